#!/bin/bash
# Builds libmodemlines.so (beside this script), the modem-line part of the Cipherlab terminal stand-in.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
[ "$here/libmodemlines.so" -nt "$here/modemlines.c" ] || gcc -shared -fPIC -O2 -o "$here/libmodemlines.so" "$here/modemlines.c" -ldl
