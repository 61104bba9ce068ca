#!/bin/bash
# Builds the printer stand-in (libwinspool.so, beside this script) for RawPrinterHelper under Mono.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
gcc -shared -fPIC -O2 -o "$here/libwinspool.so" "$here/winspool.c"
