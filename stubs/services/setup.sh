#!/bin/sh
# STAND-IN servers for the SybeTor client: one-time machine setup (idempotent, run as root).
# - a local CA and a server certificate for every HTTPS host name of server.py (in $SYBETOR_SERVICES_DIR)
# - the CA trusted system-wide and by Mono (update-ca-certificates; ca-certificates-mono syncs Mono)
# - /etc/hosts: the stand-in host names in one marked block, replaced (not duplicated) on rerun
set -eu
HERE=$(cd "$(dirname "$0")" && pwd)
DIR=${SYBETOR_SERVICES_DIR:-/tmp/sybetor-services}
PY=/usr/bin/python3
mkdir -p "$DIR"
cd "$DIR"

if [ ! -s ca.key ] || [ ! -s ca.crt ]; then
    openssl req -x509 -newkey rsa:2048 -nodes -sha256 -days 3650 -keyout ca.key -out ca.crt \
        -subj "/CN=SybeTor stand-in services test CA" \
        -addext "basicConstraints=critical,CA:TRUE" -addext "keyUsage=critical,keyCertSign,cRLSign" 2>/dev/null
    rm -f server.crt
fi

# Server certificate; remade when the host name list of server.py changes.
"$PY" "$HERE/server.py" --san > san.new
if [ ! -s server.crt ] || ! cmp -s san.new san.txt; then
    { printf 'basicConstraints=CA:FALSE\nkeyUsage=critical,digitalSignature,keyEncipherment\n'
      printf 'extendedKeyUsage=serverAuth\nsubjectKeyIdentifier=hash\nauthorityKeyIdentifier=keyid\n'
      printf 'subjectAltName=IP:127.0.0.1,DNS:localhost'; sed 's/^/,DNS:/' san.new | tr -d '\n'; echo; } > server.ext
    openssl req -new -newkey rsa:2048 -nodes -keyout server.key -out server.csr \
        -subj "/CN=ssl.service.example" 2>/dev/null
    openssl x509 -req -in server.csr -CA ca.crt -CAkey ca.key -CAcreateserial -sha256 -days 825 \
        -extfile server.ext -out server.crt 2>/dev/null
    rm -f server.csr
    mv san.new san.txt
else
    rm -f san.new
fi
chmod 600 ca.key server.key

# Trust the CA (system store, and Mono's through the ca-certificates-mono hook).
CA_DEST=/usr/local/share/ca-certificates/sybetor-stub-ca.crt
if ! cmp -s ca.crt "$CA_DEST"; then
    cp ca.crt "$CA_DEST"
    update-ca-certificates >/dev/null
fi
# Make sure Mono's store has it even if the hook did not run (cert-sync only adds).
if command -v cert-sync >/dev/null 2>&1; then
    cert-sync --quiet /etc/ssl/certs/ca-certificates.crt >/dev/null 2>&1 || true
fi

# /etc/hosts: rewrite in place (it may be a bind mount), keeping everything outside the block.
BEGIN="# BEGIN sybetor stand-in services"
END="# END sybetor stand-in services"
{ sed "/^$BEGIN\$/,/^$END\$/d" /etc/hosts
  echo "$BEGIN"; "$PY" "$HERE/server.py" --hosts; echo "$END"; } > "$DIR/hosts.new"
if ! cmp -s "$DIR/hosts.new" /etc/hosts; then
    cat "$DIR/hosts.new" > /etc/hosts
fi
rm -f "$DIR/hosts.new"
echo "setup done: certificates in $DIR, CA at $CA_DEST, /etc/hosts block updated"
