#!/bin/sh
# bash run.sh test   builds every part and runs every test
# bash run.sh start  builds and starts the Visual Basic client with the stand-ins of stubs/
# Both set up and start the services stand-in (root: /etc/hosts, CA) and, without a display, Xvfb
# with openbox.
set -eu
cd "$(dirname "$0")"
export MONO_IOMAP=all SYBETOR_PROGRAMS=/tmp/sybetor-programs
export PATH="$SYBETOR_PROGRAMS:$PATH"
bash stubs/services/setup.sh
bash stubs/services/start.sh
sh stubs/programs/build.sh "$SYBETOR_PROGRAMS"
if [ -z "${DISPLAY:-}" ]; then
    export DISPLAY=:99
    if ! pgrep -f "Xvfb $DISPLAY" >/dev/null; then
        Xvfb "$DISPLAY" -screen 0 1024x768x24 -nolisten tcp >/dev/null 2>&1 &
        sleep 2
        openbox >/dev/null 2>&1 &    # a window manager, so that minimizing a window works
        sleep 1
    fi
fi
case "${1:-test}" in
    test)
        dotnet build SybeTor.slnx
        dotnet test SybeTor.slnx --no-build -m:1 ;;
    start)
        dotnet build SybeTor/src/App.vbproj
        cd SybeTor/src/bin/App/Debug/net48 && exec mono App.exe ;;
esac
