#!/bin/bash
# Stand-in for the vendors' feed servers that VendorClasses downloads from: an FTP server
# (Debian's pyftpdlib) giving the BRE and VGPC price books in <datadir>/BRE and <datadir>/VGPC to the
# licence's FTP user, and an HTTP server (python3 -m http.server) giving the STL catalogue in
# <datadir>/STL. A BRE price book kept as plain text in <datadir>/BRE/BRE.plain.txt is served as
# BRE.txt in the feed's encrypted form (UTF-16 text, AES with its key and IV carried in the file).
# A new <datadir> starts with the sample feeds of tests/VB.Tests/Feeds. Logs: <datadir>/*.log
# Usage: stubs/Feeds/start.sh <datadir> <ftpuser> <ftppassword> [ftpport] [httpport]   (2121, 8734)
set -e
here="$(cd "$(dirname "$0")" && pwd)"
data="$(realpath -m "$1")"; user="$2"; password="$3"; ftp="${4:-2121}"; http="${5:-8734}"
if [ ! -d "$data" ]; then
  mkdir -p "$data"
  cp -r "$here/../../tests/VB.Tests/Feeds/"{BRE,VGPC,STL} "$data/"
  mv "$data/BRE/BRE.txt" "$data/BRE/BRE.plain.txt"
fi
if [ "$data/BRE/BRE.plain.txt" -nt "$data/BRE/BRE.txt" ]; then
  key64="$(openssl rand -base64 32)"; iv64="$(openssl rand -base64 16)"
  key="$(printf '%s' "$key64" | base64 -d | od -An -tx1 | tr -d ' \n')"; iv="$(printf '%s' "$iv64" | base64 -d | od -An -tx1 | tr -d ' \n')"
  { printf '%s%s%s' "${iv64:0:12}" "$key64" "${iv64:12}"
    iconv -f UTF-8 -t UTF-16LE "$data/BRE/BRE.plain.txt" | openssl enc -aes-256-cbc -K "$key" -iv "$iv" | base64 -w0; } > "$data/BRE/BRE.txt"
fi
up() { (echo > "/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
up "$ftp" || nohup /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p "$ftp" -d "$data" -u "$user" -P "$password" >> "$data/ftp.log" 2>&1 &
up "$http" || nohup /usr/bin/python3 -m http.server --bind 127.0.0.1 "$http" --directory "$data/STL" >> "$data/http.log" 2>&1 &
for i in $(seq 1 50); do up "$ftp" && up "$http" && { echo "Feed stand-ins running: ftp://127.0.0.1:$ftp, http://127.0.0.1:$http (data: $data)"; exit 0; }; sleep 0.1; done
echo "Feed stand-ins did not start; see $data/*.log" >&2; exit 1
