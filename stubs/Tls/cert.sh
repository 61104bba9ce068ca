#!/bin/bash
# Makes the TLS certificate the local stand-ins (LeadsOnline ticket service, mail server) serve, for
# localhost and 127.0.0.1, and makes this machine trust it: Debian's store and Mono's (cert-sync).
# Usage: stubs/Tls/cert.sh   -> stubs/Tls/localhost.pem, stubs/Tls/localhost.key (made once)
set -e
here="$(cd "$(dirname "$0")" && pwd)"
# Each checkout's certificate has its own subject: trust stores keep one certificate per subject, so
# checkouts on one machine would otherwise replace each other's trusted certificate.
tag="$(echo -n "$here" | md5sum | cut -c1-8)"
if ! openssl x509 -noout -subject -in "$here/localhost.pem" 2>/dev/null | grep -q "$tag"; then
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=localhost/O=stand-ins $tag" \
    -addext "subjectAltName=DNS:localhost,IP:127.0.0.1" -addext "basicConstraints=critical,CA:TRUE" \
    -keyout "$here/localhost.key" -out "$here/localhost.pem" 2>/dev/null
fi
cp "$here/localhost.pem" "/usr/local/share/ca-certificates/retail-stand-ins-localhost-$tag.crt"
update-ca-certificates --fresh >/dev/null 2>&1 || true
cert-sync --quiet --user "$here/localhost.pem" >/dev/null
cert-sync --quiet "$here/localhost.pem" >/dev/null 2>&1 || true
