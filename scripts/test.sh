#!/usr/bin/env bash
# Build-and-test command: installs what a fresh Debian machine lacks, builds Enterprise.sln,
# and runs every test assembly under Mono inside Xvfb. Fails on any build or test failure.
set -euo pipefail
cd "$(dirname "$0")/.."
ROOT=$PWD

need=()
for p in mono-complete xvfb xauth gss-ntlmssp python3-pyftpdlib python3-aiosmtpd openssl ca-certificates gcc libc6-dev python3 x11-utils; do dpkg -s "$p" >/dev/null 2>&1 || need+=("$p"); done
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null
fi

export MONO_IOMAP=all
# Windows sign-in for SqlClient (GSSAPI through gss-ntlmssp) and the Windows "Administrators" group.
export NTLM_USER_FILE=$ROOT/stubs/ntlm_users
getent group Administrators >/dev/null || groupadd Administrators
id -nG | grep -qw Administrators || usermod -aG Administrators "$(id -un)"
dotnet build Enterprise.sln -c Debug -nologo -v q -clp:NoSummary
# Hosts of garlerex: the printer stand-in (winspool for RawPrinterHelper) and a local event log.
bash stubs/Printer/build.sh
export LD_LIBRARY_PATH=$ROOT/stubs/Printer${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}
rm -rf "$ROOT/.data/eventlog"
export MONO_EVENTLOG_TYPE=local:$ROOT/.data/eventlog
# The SQL Server stand-in, on a fresh data folder.
pkill -f "SqlServer.dll $ROOT/.data/test" 2>/dev/null && sleep 1 || true
pkill -f "(IngramCWS|AmazonMWS).dll $ROOT/.data/test" 2>/dev/null && sleep 1 || true
rm -rf "$ROOT/.data/test"
bash stubs/SqlServer/start.sh "$ROOT/.data/test"
# The host stand-ins of the web services, each on its own data folder that the tests fill.
export INGRAM_CWS_DATA=$ROOT/.data/test/ingram
export AMAZON_MWS_DATA=$ROOT/.data/test/amazon
trap 'pkill -f "SqlServer.dll $ROOT/.data/test" || true; pkill -f "IngramCWS.dll $INGRAM_CWS_DATA" || true; pkill -f "AmazonMWS.dll $AMAZON_MWS_DATA" || true' EXIT
bash stubs/IngramCWS/start.sh "$INGRAM_CWS_DATA" 8731
bash stubs/AmazonMWS/start.sh "$AMAZON_MWS_DATA" 8732

# The TLS certificate of the mail and LeadsOnline stand-ins, trusted before any test process starts
# (Mono reads its trust store once per process).
bash stubs/Tls/cert.sh
# The Cipherlab terminal stand-in's modem lines, preloaded into the test runs (FenvoTia's device import),
# and the desktop's "open this document" stand-in (the reports the jobs open).
bash stubs/Cipherlab/build.sh
bash stubs/Desktop/build.sh
export DOCUMENT_OPENER=$ROOT/stubs/Desktop/open.sh
NUGET_PACKAGES=${NUGET_PACKAGES:-$HOME/.nuget/packages}
RUNNER=$NUGET_PACKAGES/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe
rm -rf TestResults; mkdir -p TestResults
passed=0; failed=0; status=0
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  name=$(basename "$dll" .dll)
  # The runner sits beside the tests, so Application.StartupPath is the folder of the shipped scripts.
  # The tests run in the runner's own AppDomain (Mono can abort its timer thread while unloading a
  # test AppDomain), so the runner takes the test assembly's config.
  cp "$(dirname "$RUNNER")"/* "$(dirname "$dll")/"
  cp "$dll.config" "$(dirname "$dll")/xunit.console.exe.config"
  LD_PRELOAD="$ROOT/stubs/Cipherlab/libmodemlines.so $ROOT/stubs/Desktop/libopener.so" xvfb-run -a mono "$(dirname "$dll")/xunit.console.exe" "$dll" -noshadow -noappdomain -xml "TestResults/$name.xml" || status=1
  p=$(grep -o 'passed="[0-9]*"' "TestResults/$name.xml" | head -1 | tr -dc 0-9)
  f=$(grep -o 'failed="[0-9]*"' "TestResults/$name.xml" | head -1 | tr -dc 0-9)
  passed=$((passed + ${p:-0})); failed=$((failed + ${f:-0}))
done
echo "tests: $passed passed, $failed failed"
exit $status
