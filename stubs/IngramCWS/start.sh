#!/bin/bash
# Builds and starts the Ingram companion service stand-in in the background; waits until it answers.
# Usage: stubs/IngramCWS/start.sh [datadir] [port]   (default: stubs/IngramCWS/data, 8731). Log: <datadir>/server.log
set -e
here="$(cd "$(dirname "$0")" && pwd)"
data="$(realpath -m "${1:-$here/data}")"
port="${2:-8731}"
if (echo > /dev/tcp/127.0.0.1/$port) 2>/dev/null; then echo "port $port is already taken"; exit 1; fi
mkdir -p "$data"
dotnet build "$here/IngramCWS.csproj" -c Release -nologo -v quiet -clp:ErrorsOnly >/dev/null || { dotnet build "$here/IngramCWS.csproj" -c Release -nologo -v quiet -clp:ErrorsOnly; exit 1; }
nohup dotnet "$here/bin/Release/net10.0/IngramCWS.dll" "$data" "$port" >> "$data/server.log" 2>&1 &
for i in $(seq 1 100); do
  if (echo > /dev/tcp/127.0.0.1/$port) 2>/dev/null; then echo "Ingram companion stand-in on http://127.0.0.1:$port/ (data: $data)"; exit 0; fi
  sleep 0.2
done
echo "Ingram companion stand-in did not start; see $data/server.log" >&2; exit 1
