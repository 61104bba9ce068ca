#!/bin/bash
# Starts the enterprise server stand-in (head-office and store server) in the background under Mono and
# waits until it answers on 127.0.0.1 on each port given (default 7597, the clients' default port).
# Usage: stubs/EnterpriseServer/start.sh [datadir] [port ...]   (default datadir: stubs/EnterpriseServer/data)
# Its store is <datadir>/data.json; log: <datadir>/server.log; process id: <datadir>/server.pid
set -e
here="$(cd "$(dirname "$0")" && pwd)"
data="$(realpath -m "${1:-$here/data}")"
shift || true
ports=("${@:-7597}")
exe="$here/bin/Debug/net48/EnterpriseServer.exe"
[ -f "$exe" ] || dotnet build "$here/EnterpriseServer.csproj" -nologo -v quiet -clp:ErrorsOnly >/dev/null
mkdir -p "$data"
nohup mono "$exe" "$data" "${ports[@]}" >> "$data/server.log" 2>&1 &
echo $! > "$data/server.pid"
for i in $(seq 1 100); do
  if (echo > "/dev/tcp/127.0.0.1/${ports[0]}") 2>/dev/null; then echo "Enterprise server stand-in running on port(s) ${ports[*]} (data: $data)"; exit 0; fi
  sleep 0.2
done
echo "Enterprise server stand-in did not start; see $data/server.log" >&2; exit 1
