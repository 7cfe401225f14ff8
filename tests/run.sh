#!/bin/sh
# Builds everything and runs all tests: a display (Xvfb :5 unless DISPLAY is set) and the RS-7
# stand-in behind /dev/ttyUSB7 are started first.
set -e
cd "$(dirname "$0")/.."
if [ -z "$DISPLAY" ]; then
    Xvfb :5 -screen 0 1600x1200x24 >/dev/null 2>&1 &
    export DISPLAY=:5
    sleep 1
fi
sh stubs/rs7.sh --port-only
sh stubs/rs7.sh --port-only --port /dev/ttyUSB10 --units 2
# A test that hangs is stopped and named after two minutes without a finished test.
MONO_IOMAP=all LD_PRELOAD="$PWD/stubs/ptyshim/libptyshim.so" dotnet test GalroVio.slnx --blame-hang-timeout 2m --blame-hang-dump-type none
