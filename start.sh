#!/bin/sh
# Starts CYTANIX under Mono (in a virtual display where there is none). Build first with ./test.sh or dotnet build.
cd "$(dirname "$0")"
export MONO_IOMAP=all
EXE=007_JalvanorCYTANIX/src/bin/Debug/net48/CYTANIX.exe
if [ -z "$DISPLAY" ]; then exec xvfb-run -a -s "-screen 0 1400x900x24" mono "$EXE" "$@"; fi
exec mono "$EXE" "$@"
