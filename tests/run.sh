#!/bin/sh
# Builds everything and runs all tests: a display (Xvfb :5 unless DISPLAY is set) and the RS-7
# stand-in behind /dev/ttyUSB7 are started first.
set -e
cd "$(dirname "$0")/.."
if [ -z "$DISPLAY" ]; then
    Xvfb :5 -noreset -screen 0 1600x1200x24 >/dev/null 2>&1 &
    export DISPLAY=:5
    sleep 1
fi
sh stubs/rs7.sh --port-only
sh stubs/rs7.sh --port-only --port /dev/ttyUSB10 --units 2
# A test that hangs is stopped and named after two minutes without a finished test.
# Now and then the Mono test host dies in native code at a random test ("Test host process crashed :
# double free or corruption" with libgdiplus freeing a font, or "[xcb] Unknown sequence number" from
# Xlib; ../shared/notes.md). Such a run, where no test failed, is run once more; a failed test fails
# the run at once.
log=$(mktemp)
for try in 1 2; do
    rc=0
    MONO_IOMAP=all LD_PRELOAD="$PWD/stubs/ptyshim/libptyshim.so" dotnet test GalroVio.slnx --blame-hang-timeout 2m --blame-hang-dump-type none >"$log" 2>&1 || rc=$?
    cat "$log"
    [ $rc = 0 ] && exit 0
    [ $try = 1 ] && grep -q "Test host process crashed" "$log" && ! grep -q "\[FAIL\]" "$log" || exit $rc
    echo "tests/run.sh: the test host crashed with no failed test; running the tests once more" >&2
done
