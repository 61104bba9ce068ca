#!/bin/bash
# Builds and starts the SQL Server stand-in in the background; waits until it answers on 127.0.0.1:1433.
# Usage: stubs/SqlServer/start.sh [datadir]   (default: stubs/SqlServer/data). Log: <datadir>/server.log
exec bash "$(dirname "$0")/../start-service.sh" SqlServer "${SQLSERVER_PORT:-1433}" "${1:-}"
