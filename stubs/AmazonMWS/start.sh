#!/bin/bash
# Starts the Amazon MWS Products stand-in. Usage: stubs/AmazonMWS/start.sh [datadir] [port]   (default port 8732)
exec bash "$(dirname "$0")/../start-service.sh" AmazonMWS "${2:-8732}" "${1:-}"
