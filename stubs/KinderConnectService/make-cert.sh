#!/usr/bin/env bash
# Stand-in TLS setup for the local KinderConnect service stand-in (own CA, server cert, trust, hosts entry); not for production. Run as root; idempotent.
set -euo pipefail

AUTH_HOST="cteccontractors.auth.us-west-1.amazoncognito.com"
HERE="$(cd "$(dirname "$0")" && pwd)"
OUT="$HERE/cert"
CA_TRUST="/usr/local/share/ca-certificates/kinderconnect-standin-ca.crt"
mkdir -p "$OUT"
cd "$OUT"

# 1. Own CA (kept once made, so the trusted CA stays the same between runs). Its name is new each
#    time: a machine may still trust the CA of an earlier work tree, and two CAs of one name
#    confuse the chain check.
if [ ! -s ca.key ] || [ ! -s ca.crt ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -sha256 -days 3650 \
    -keyout ca.key -out ca.crt -subj "/CN=KinderConnect Stand-in Local CA $(date +%Y%m%d%H%M%S)-$RANDOM" \
    -addext "basicConstraints=critical,CA:TRUE" -addext "keyUsage=critical,keyCertSign,cRLSign" \
    -addext "subjectKeyIdentifier=hash"
  rm -f server.crt server.pfx
fi

# 2. Server certificate for localhost, the token host and 127.0.0.1, signed by the CA.
if [ ! -s server.crt ] || [ ! -s server.key ] || ! openssl verify -CAfile ca.crt server.crt >/dev/null 2>&1 \
   || ! openssl x509 -in server.crt -noout -ext subjectAltName | grep -q "DNS:$AUTH_HOST"; then
  cat > server.ext <<EXT
basicConstraints=CA:FALSE
keyUsage=critical,digitalSignature,keyEncipherment
extendedKeyUsage=serverAuth
subjectAltName=DNS:localhost,DNS:$AUTH_HOST,IP:127.0.0.1
authorityKeyIdentifier=keyid
subjectKeyIdentifier=hash
EXT
  openssl req -newkey rsa:2048 -nodes -sha256 -keyout server.key -out server.csr -subj "/CN=localhost"
  openssl x509 -req -in server.csr -CA ca.crt -CAkey ca.key -CAcreateserial -sha256 -days 825 \
    -extfile server.ext -out server.crt
  rm -f server.csr server.pfx
fi

# 3. PFX (empty password) with algorithms Mono 6.8 can read (OpenSSL 3's defaults are too new for it).
if [ ! -s server.pfx ]; then
  openssl pkcs12 -export -out server.pfx -inkey server.key -in server.crt -certfile ca.crt \
    -passout pass: -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1
fi

# 4. Trust the CA system-wide; with ca-certificates-mono this also runs cert-sync for Mono.
if ! cmp -s ca.crt "$CA_TRUST"; then
  cp ca.crt "$CA_TRUST"
  update-ca-certificates
fi
# Check Mono's machine store holds the CA (files there are named by key identifier); sync if not.
SKI="$(openssl x509 -in ca.crt -noout -ext subjectKeyIdentifier | tail -n1 | tr -d ' :')"
if ! ls /usr/share/.mono/certs/Trust 2>/dev/null | grep -qi "$SKI"; then
  cert-sync /etc/ssl/certs/ca-certificates.crt
fi
ls /usr/share/.mono/certs/Trust | grep -qi "$SKI" && echo "Mono trusts the stand-in CA ($SKI)."

# 5. Point the token host at this machine.
if ! grep -Eq "^[[:space:]]*127\.0\.0\.1[[:space:]].*\b${AUTH_HOST//./\\.}\b" /etc/hosts; then
  echo "127.0.0.1 $AUTH_HOST" >> /etc/hosts
fi

echo "PFX: $OUT/server.pfx (empty password)"
