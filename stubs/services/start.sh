#!/bin/sh
# STAND-IN servers for the SybeTor client: start server.py in the background (run setup.sh first).
# Pid file and log in $SYBETOR_SERVICES_DIR (default /tmp/sybetor-services). Waits until it answers.
set -eu
HERE=$(cd "$(dirname "$0")" && pwd)
DIR=${SYBETOR_SERVICES_DIR:-/tmp/sybetor-services}
export SYBETOR_SERVICES_DIR="$DIR"
mkdir -p "$DIR"
if [ -s "$DIR/server.pid" ] && kill -0 "$(cat "$DIR/server.pid")" 2>/dev/null; then
    echo "already running, pid $(cat "$DIR/server.pid")"
else
    nohup /usr/bin/python3 "$HERE/server.py" >>"$DIR/server.log" 2>&1 </dev/null &
    echo $! > "$DIR/server.pid"
fi
# All four listeners are bound before any serves, so one answer means all are up.
i=0
until /usr/bin/python3 -c '
import http.client, sys
c = http.client.HTTPConnection("127.0.0.1", 80, timeout=2)
c.request("GET", "/getip.php?name=ip-us", headers={"Host": "dns.vpnresolver.example"})
sys.exit(c.getresponse().status != 200)' 2>/dev/null; do
    i=$((i + 1))
    if [ $i -ge 50 ] || ! kill -0 "$(cat "$DIR/server.pid")" 2>/dev/null; then
        echo "server did not start; see $DIR/server.log" >&2
        tail -n 20 "$DIR/server.log" >&2 || true
        exit 1
    fi
    sleep 0.2
done
echo "stand-in services up, pid $(cat "$DIR/server.pid"), log $DIR/server.log"
