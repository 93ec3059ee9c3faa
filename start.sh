#!/bin/sh
# Starts the meter stand-in (RM2 by default; NBM-520 or NBM-550 as first argument, "none" for no stand-in) on
# /dev/ttyUSB0 and CYTANIX under Mono (in a virtual display where there is none). Further arguments go to CYTANIX.
# Build first with ./test.sh.
cd "$(dirname "$0")"
export MONO_IOMAP=all
stubs/Printer/start-printer.sh
device=${1:-RM2}; [ $# -gt 0 ] && shift
if [ "$device" != none ]; then
  stubs/Meter/start-meter.sh "$device" 0 < /dev/null > /tmp/cytanix-meter.log 2>&1 &
  meter=$!
  trap 'kill $meter 2>/dev/null' EXIT INT TERM
  while [ ! -e /dev/ttyUSB0 ]; do sleep 0.2; done
  export LD_PRELOAD="$PWD/stubs/Meter/bin/libptyshim.so"
fi
EXE=CYTANIX/bin/Debug/net48/CYTANIX.exe
if [ -z "$DISPLAY" ]; then xvfb-run -a -s "-screen 0 1400x900x24" mono "$EXE" "$@"; else mono "$EXE" "$@"; fi
