#!/bin/bash
# Builds libopener.so (beside this script), the desktop's "open this document" stand-in.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
[ "$here/libopener.so" -nt "$here/opener.c" ] || gcc -shared -fPIC -O2 -o "$here/libopener.so" "$here/opener.c" -ldl
