#!/bin/sh
# STAND-IN servers for the SybeTor client: stop the server started by start.sh (by its pid file).
set -u
DIR=${SYBETOR_SERVICES_DIR:-/tmp/sybetor-services}
PIDFILE="$DIR/server.pid"
[ -s "$PIDFILE" ] || { echo "not running (no pid file)"; exit 0; }
PID=$(cat "$PIDFILE")
if kill -0 "$PID" 2>/dev/null && grep -q 'server\.py' "/proc/$PID/cmdline" 2>/dev/null; then
    kill "$PID"
    i=0
    while kill -0 "$PID" 2>/dev/null && [ $i -lt 50 ]; do sleep 0.1; i=$((i + 1)); done
    kill -0 "$PID" 2>/dev/null && kill -9 "$PID"
    echo "stopped pid $PID"
else
    echo "not running (stale pid file)"
fi
rm -f "$PIDFILE"
