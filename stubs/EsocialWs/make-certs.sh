#!/usr/bin/env bash
# Stands in for the ICP-Brasil certificates of the eSocial program and services: makes a test CA
# (C=BR, O=ICP-Brasil), an employer certificate it issues (CNPJ in the subject-alternative-name
# otherName 2.16.76.1.3.3) and the server certificate of the local eSocial web-service stand-in
# (localhost, 127.0.0.1); installs them for Mono: the employer's certificate and key into
# CurrentUser/My (certmgr), the CA into Mono's trusted roots (cert-sync --user).
# Usage: make-certs.sh [dir (default ~/.esocialws)] [cnpj (default 12345678000195)]
# Files: ca.crt, empregador.pfx, servidor.pfx (PKCS#12 password "esocial"). Existing files are kept
# (delete the folder to make new ones); cert-sync --user leaves only this CA in the user's Mono trust.
set -euo pipefail
dir=${1:-$HOME/.esocialws}; cnpj=${2:-12345678000195}; pw=esocial
mkdir -p "$dir"; cd "$dir"
exec 9>.lock; flock 9   # the C# and VB test runs may call this at once
leaf() { # name subject extensions
  openssl req -newkey rsa:2048 -nodes -keyout "$1.key" -out "$1.csr" -subj "$2" 2>/dev/null
  printf '%b\n' "$3" > "$1.ext"
  openssl x509 -req -in "$1.csr" -CA ca.crt -CAkey ca.key -CAcreateserial -days 1825 -out "$1.crt" -extfile "$1.ext" 2>/dev/null
  openssl pkcs12 -export -in "$1.crt" -inkey "$1.key" -out "$1.pfx" -passout "pass:$pw" -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1
}
if [ ! -f servidor.pfx ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -keyout ca.key -out ca.crt -days 3650 -subj "/C=BR/O=ICP-Brasil/OU=Teste/CN=AC Teste eSocial $(date +%Y%m%d%H%M%S)" \
    -addext basicConstraints=critical,CA:true -addext keyUsage=critical,keyCertSign,cRLSign 2>/dev/null
  leaf empregador "/C=BR/O=ICP-Brasil/OU=Teste/CN=EMPREGADOR TESTE:$cnpj" \
    "subjectAltName=otherName:2.16.76.1.3.3;OCTETSTRING:$cnpj\nkeyUsage=digitalSignature,nonRepudiation,keyEncipherment\nextendedKeyUsage=clientAuth"
  leaf servidor "/CN=localhost" "subjectAltName=DNS:localhost,IP:127.0.0.1\nextendedKeyUsage=serverAuth"
fi
certmgr -add -c -p "$pw" My empregador.pfx >/dev/null
cert-sync --user ca.crt >/dev/null
