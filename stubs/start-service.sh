#!/bin/bash
# Builds and starts one of the .NET stand-ins (stubs/NAME, a program taking <datadir> <port>) in the
# background; waits until it answers on 127.0.0.1:<port>.
# Usage: stubs/start-service.sh NAME PORT [datadir]   (default datadir: stubs/NAME/data). Log: <datadir>/server.log
set -e
name="$1"; port="$2"; here="$(cd "$(dirname "$0")/$name" && pwd)"
data="$(realpath -m "${3:-$here/data}")"
if (echo > /dev/tcp/127.0.0.1/$port) 2>/dev/null; then echo "$name stand-in already running on port $port"; exit 0; fi
mkdir -p "$data"
dotnet build "$here/$name.csproj" -c Release -nologo -v quiet -clp:ErrorsOnly >/dev/null || { dotnet build "$here/$name.csproj" -c Release -nologo -v quiet -clp:ErrorsOnly; exit 1; }
nohup dotnet "$here/bin/Release/net10.0/$name.dll" "$data" "$port" >> "$data/server.log" 2>&1 &
for i in $(seq 1 100); do
  if (echo > /dev/tcp/127.0.0.1/$port) 2>/dev/null; then echo "$name stand-in running on port $port (data: $data, log: $data/server.log)"; exit 0; fi
  sleep 0.2
done
echo "$name stand-in did not start; see $data/server.log" >&2; exit 1
