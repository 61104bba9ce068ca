#!/usr/bin/env bash
# Starts the launcher (VBForms) against the stand-ins: the SQL Server stand-in and the enterprise
# server stand-in (head office and store server on port 7597) on data folders under <datadir>
# (default .data/launcher), writes the settings files that point at them (Server.dat and VB6.dat
# beside the launcher, EPOSClientSettings.dat beside the launcher and beside the EPOSCore stand-in),
# adds the user to the Unix group "Administrators", and runs the launcher under the display
# (xvfb-run when there is none). VB6.dat names the EPOSCore stand-in (written only when missing; an
# empty VB6.dat makes the launcher offer EPOSCore's install, served from this machine).
# Usage: scripts/start-launcher.sh [datadir]
set -euo pipefail
cd "$(dirname "$0")/.."
ROOT=$PWD
DATA=$(realpath -m "${1:-$ROOT/.data/launcher}")
LAUNCHER=$ROOT/VBForms/bin/Debug/net48
EPOSCORE=$ROOT/stubs/EPOSCore/bin/Debug/net48

export MONO_IOMAP=all
# Documents the launcher opens show in a window through the desktop's "open this document" stand-in.
bash stubs/Desktop/build.sh
export DOCUMENT_OPENER=$ROOT/stubs/Desktop/open.sh LD_PRELOAD=$ROOT/stubs/Desktop/libopener.so
export NTLM_USER_FILE=$ROOT/stubs/ntlm_users
getent group Administrators >/dev/null || groupadd Administrators
id -nG | grep -qw Administrators || usermod -aG Administrators "$(id -un)"

dotnet build stubs/EPOSCore/EPOSCore.vbproj -nologo -v q -clp:ErrorsOnly >/dev/null
bash stubs/SqlServer/start.sh "$DATA/sql"
if [ ! -f "$DATA/enterprise/data.json" ]; then
  mkdir -p "$DATA/enterprise"
  echo '{"Users": {"pos": "secret"}, "Stores": [{"StoreID": "1001", "Description": "Main"}, {"StoreID": "1002", "Description": "North"}]}' > "$DATA/enterprise/data.json"
fi
(echo > /dev/tcp/127.0.0.1/7597) 2>/dev/null || bash stubs/EnterpriseServer/start.sh "$DATA/enterprise" 7597

mkdir -p "$DATA/backup"
[ -f "$LAUNCHER/Server.dat" ] || cat > "$LAUNCHER/Server.dat" <<XML
<?xml version="1.0" encoding="utf-16"?>
<FenvoTiaServerSettings>
  <ServerName>(local)\fenvotia</ServerName>
  <Integrated>False</Integrated>
  <BackupDirectory>$DATA/backup</BackupDirectory>
</FenvoTiaServerSettings>
XML
[ -f "$LAUNCHER/VB6.dat" ] || printf '%s' "$EPOSCORE/EPOSCore.exe" > "$LAUNCHER/VB6.dat"
for dir in "$LAUNCHER" "$EPOSCORE"; do
  cat > "$dir/EPOSClientSettings.dat" <<XML
<Settings>
  <CorpServerIP>127.0.0.1</CorpServerIP>
  <CorpPort>7597</CorpPort>
  <StoreServerComputer>localhost</StoreServerComputer>
  <StorePort>7597</StorePort>
  <UserName>pos</UserName>
  <Password>secret</Password>
  <SC></SC>
</Settings>
XML
done

# EPOSCore's installer download (stubs/EPOSCore/installer.sh: the EPOSCore stand-in and its setup),
# served from this machine on INSTALLER_PORT (default 8733); EPOSCoreInstallUrl points at it.
INSTALLER_PORT=${INSTALLER_PORT:-8733}
bash stubs/EPOSCore/installer.sh "$DATA/installer"
if ! (echo > /dev/tcp/127.0.0.1/$INSTALLER_PORT) 2>/dev/null; then
  nohup /usr/bin/python3 -m http.server --bind 127.0.0.1 "$INSTALLER_PORT" --directory "$DATA/installer" >> "$DATA/installer/server.log" 2>&1 &
  for i in $(seq 1 50); do (echo > /dev/tcp/127.0.0.1/$INSTALLER_PORT) 2>/dev/null && break; sleep 0.1; done
fi
sed -i "s|<value>[^<]*EPOSCoreInstall.zip</value>|<value>http://127.0.0.1:$INSTALLER_PORT/EPOSCoreInstall.zip</value>|" "$LAUNCHER/VBForms.exe.config"

cd "$LAUNCHER"
# The launcher ends once it has started EPOSCore; without a display of its own the run waits for the
# EPOSCore stand-in's window to close before the display goes.
if [ -n "${DISPLAY:-}" ]; then mono VBForms.exe
else xvfb-run -a -s "-noreset -screen 0 1024x768x24" bash -c 'mono VBForms.exe; sleep 2; while pgrep -f EPOSCore.exe >/dev/null; do sleep 1; done'; fi
