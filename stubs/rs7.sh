#!/bin/sh
# rs7.sh -- runs the program against the RS-7 stand-in.
# Builds the stand-in (stubs/RS7) and the pty shim (stubs/ptyshim), creates the serial port with
# socat (PTY,link=PORT,raw,echo=0 EXEC:mono RS7.exe), then builds the program and starts it under
# Mono with the shim preloaded, in the current folder, and stops socat when the program exits.
# Usage: stubs/rs7.sh [--port-only] [--units 2] [--port /dev/ttyUSB7] [--no-app-build]
#   --port-only     only set up the port and leave socat running, for tests and CI; prints socat's
#                   pid (also in /tmp/rs7-socat-<port name>.pid)
#   --units 2       a second unit in the chain
#   --port PATH     the port to create (default /dev/ttyUSB7; /dev needs root)
#   --no-app-build  start the program as last built (src/bin/Debug/net48/*.exe)
# Needs dotnet, mono, socat, gcc, and a DISPLAY for the program (e.g. Xvfb :7 & DISPLAY=:7).
set -e
here=$(cd "$(dirname "$0")" && pwd)
root=$(dirname "$here")
port=/dev/ttyUSB7 units=1 only= build=1
while [ $# -gt 0 ]; do
    case $1 in
        --port-only) only=1 ;;
        --units) units=$2; shift ;;
        --port) port=$2; shift ;;
        --no-app-build) build= ;;
        *) echo "usage: $0 [--port-only] [--units 1|2] [--port PATH] [--no-app-build]" >&2; exit 2 ;;
    esac
    shift
done
pidfile=/tmp/rs7-socat-$(basename "$port").pid

dotnet build "$here/RS7/RS7.vbproj" -nologo -v q
gcc -shared -fPIC -o "$here/ptyshim/libptyshim.so" "$here/ptyshim/shim.c" -ldl
[ -z "$only" ] && [ -n "$build" ] && dotnet build "$(ls "$root"/src/*.vbproj)" -nologo -v q

# A port left by an earlier run of this script is taken down first.
[ -f "$pidfile" ] && kill "$(cat "$pidfile")" 2>/dev/null && sleep 0.5
rm -f "$pidfile"
setsid socat "PTY,link=$port,raw,echo=0" \
    EXEC:"mono $here/RS7/bin/Debug/net48/RS7.exe --units $units" </dev/null >/tmp/rs7-socat.log 2>&1 &
echo $! >"$pidfile"
i=0
while [ ! -e "$port" ]; do
    i=$((i + 1))
    [ $i -gt 100 ] && { echo "rs7.sh: socat did not create $port (see /tmp/rs7-socat.log)" >&2; exit 1; }
    sleep 0.1
done
if [ -n "$only" ]; then
    echo "RS-7 stand-in on $port, socat pid $(cat "$pidfile")"
    exit 0
fi

trap 'kill "$(cat "$pidfile")" 2>/dev/null; rm -f "$pidfile"' EXIT INT TERM
echo "RS-7 stand-in on $port: choose it in the COM combo."
MONO_IOMAP=all LD_PRELOAD="$here/ptyshim/libptyshim.so" mono "$(ls "$root"/src/bin/Debug/net48/*.exe)"
