#!/bin/bash
# Builds and starts the SQL Server stand-in in the background; waits until it answers on 127.0.0.1:1433.
# Usage: stubs/SqlServer/start.sh [datadir]   (default: stubs/SqlServer/data). Log: <datadir>/server.log
set -e
here="$(cd "$(dirname "$0")" && pwd)"
data="$(realpath -m "${1:-$here/data}")"
port="${SQLSERVER_PORT:-1433}"
if (echo > /dev/tcp/127.0.0.1/$port) 2>/dev/null; then echo "SQL Server stand-in already running on port $port"; exit 0; fi
mkdir -p "$data"
dotnet build "$here/SqlServer.csproj" -c Release -nologo -v quiet -clp:ErrorsOnly >/dev/null || { dotnet build "$here/SqlServer.csproj" -c Release -nologo -v quiet -clp:ErrorsOnly; exit 1; }
nohup dotnet "$here/bin/Release/net10.0/SqlServer.dll" "$data" "$port" >> "$data/server.log" 2>&1 &
for i in $(seq 1 100); do
  if (echo > /dev/tcp/127.0.0.1/$port) 2>/dev/null; then echo "SQL Server stand-in running on port $port (data: $data, log: $data/server.log)"; exit 0; fi
  sleep 0.2
done
echo "SQL Server stand-in did not start; see $data/server.log" >&2; exit 1
