#!/usr/bin/env bash
# Makes the certificate for localhost that the FinanzOnline stand-in serves (stubs/localhost.pfx,
# in a form that Mono reads) and trusts it in Mono's user store. Does nothing where it exists.
set -e
cd "$(dirname "$0")"
[ -f localhost.pfx ] && exit 0
openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=localhost/O=FinanzOnline stand-in $(date +%s)" -addext subjectAltName=DNS:localhost -keyout localhost.key -out localhost.pem 2>/dev/null
openssl pkcs12 -export -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1 -inkey localhost.key -in localhost.pem -out localhost.pfx -passout pass:
cert-sync --user localhost.pem >/dev/null
