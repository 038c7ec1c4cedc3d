#!/bin/sh
# Builds the host-program stand-in (standin.c) under each name the client looks for, into $1.
set -eu
out=${1:-/tmp/sybetor-programs}
mkdir -p "$out"
cc -O2 -o "$out/standin" "$(dirname "$0")/standin.c"
for name in chrome firefox BitTorrent emule utorrent; do cp "$out/standin" "$out/$name"; done
