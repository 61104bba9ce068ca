#!/bin/bash
# Starts the back office (FenvoTia) for a cashier, as EPOSCore does: the stand-ins it needs (SQL
# Server, the head-office server, the printers' spool folders, the Cipherlab terminal), then
# FenvoTia.exe under the display ($DISPLAY, or a virtual one through xvfb-run).
# Usage: scripts/start-backoffice.sh <cashierID> [datadir]   (default datadir: .data/backoffice)
# The databases and the licence record must already be in the SQL stand-in's data (<datadir>/sql);
# the launcher (VBForms) makes them. FenvoTiaSettings.dat beside the program names the server
# (written with "localhost" when missing).
set -e
ROOT="$(cd "$(dirname "$0")/.." && pwd)"
cashier="${1:?usage: scripts/start-backoffice.sh <cashierID> [datadir]}"
data="$(realpath -m "${2:-$ROOT/.data/backoffice}")"
BIN="$ROOT/FenvoTia/bin/Debug/net48"
[ -f "$BIN/FenvoTia.exe" ] || dotnet build "$ROOT/FenvoTia/FenvoTia.csproj" -nologo -v quiet -clp:ErrorsOnly >/dev/null
export MONO_IOMAP=all NTLM_USER_FILE="$ROOT/stubs/ntlm_users"
mkdir -p "$data"
bash "$ROOT/stubs/SqlServer/start.sh" "$data/sql"
bash "$ROOT/stubs/EnterpriseServer/start.sh" "$data/enterprise" "${CORP_PORT:-7597}"
# Labels and receipts: each printer the station names is a folder of print jobs here (garlerex's
# printer stand-in, found through LD_LIBRARY_PATH).
bash "$ROOT/stubs/Printer/build.sh"
export LD_LIBRARY_PATH="$ROOT/stubs/Printer${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
export PRINTER_SPOOL="${PRINTER_SPOOL:-$data/printers}"
mkdir -p "$PRINTER_SPOOL"
# The Cipherlab terminal in its cradle on the station's serial port (COM<CL8000ComPort> in the
# program's folder); its records are the lines of <datadir>/cipherlab.txt.
bash "$ROOT/stubs/Cipherlab/build.sh"
# Reports open in a window through the desktop's "open this document" stand-in.
bash "$ROOT/stubs/Desktop/build.sh"
export DOCUMENT_OPENER="$ROOT/stubs/Desktop/open.sh"
export LD_PRELOAD="$ROOT/stubs/Cipherlab/libmodemlines.so $ROOT/stubs/Desktop/libopener.so"
python3 "$ROOT/stubs/Cipherlab/cipherlab.py" "$data/cipherlab.txt" "$BIN/COM${CIPHERLAB_PORT:-1}" &
trap "kill $! 2>/dev/null || true" EXIT
# The vendor feeds of the BRE, STL and VGPC screens (stubs/Feeds on <datadir>/feeds), for the FTP user
# and password of the licence (FEED_USER/FEED_PASSWORD, default feeds/feed-pw); the program's feed
# addresses (FenvoTia.exe.config) point at them.
bash "$ROOT/stubs/Feeds/start.sh" "$data/feeds" "${FEED_USER:-feeds}" "${FEED_PASSWORD:-feed-pw}" 2121 8734
sed -i -e 's|ftp://[^/<]*/|ftp://127.0.0.1:2121/|' -e 's|<value>http://[^<]*/active-large.csv|<value>http://127.0.0.1:8734/active-large.csv|' "$BIN/FenvoTia.exe.config"
[ -f "$BIN/FenvoTiaSettings.dat" ] || echo "<Settings><DatabaseServer>localhost</DatabaseServer><VB6Location>7597</VB6Location></Settings>" > "$BIN/FenvoTiaSettings.dat"
cd "$BIN"
if [ -n "$DISPLAY" ]; then mono FenvoTia.exe "$cashier"; else xvfb-run -a mono FenvoTia.exe "$cashier"; fi
