#!/bin/bash
# Starts the Ingram companion service stand-in. Usage: stubs/IngramCWS/start.sh [datadir] [port]   (default port 8731)
exec bash "$(dirname "$0")/../start-service.sh" IngramCWS "${2:-8731}" "${1:-}"
