#!/bin/sh
# Starts the meter stand-in: builds the pty shim (gcc) and the stand-in (dotnet) when needed, makes a
# pty pair with socat whose near end is /dev/ttyUSB<n> and runs the stand-in (mono) on its far end.
# Usage: start-meter.sh [RM2|NBM-520|NBM-550] [n] [data file]   (default: RM2 0 rm2-memory.txt)
#        start-meter.sh build                                  (only builds)
# The program that connects must run with LD_PRELOAD=<this folder>/bin/libptyshim.so.
# A line "local" typed into the stand-in leaves remote mode, as the meter's keys do.
set -e
dir=$(cd "$(dirname "$0")" && pwd)
[ "$dir/bin/libptyshim.so" -nt "$dir/ptyshim.c" ] || { mkdir -p "$dir/bin"; gcc -shared -fPIC -O2 -o "$dir/bin/libptyshim.so" "$dir/ptyshim.c" -ldl; }
[ "$dir/bin/Meter.exe" -nt "$dir/CMeter.cs" ] || dotnet build "$dir/Meter.csproj" -nologo -v q >&2
[ "$1" = build ] && exit 0
device=${1:-RM2}; n=${2:-0}; data=${3:-$dir/rm2-memory.txt}
port=/dev/ttyUSB$n; far=/tmp/cytanix-meter$n
[ -L $port ] && [ ! -e $port ] && rm -f $port
[ -e $port ] && { echo "$port is in use: choose another n" >&2; exit 1; }
socat pty,raw,echo=0,link=$port pty,raw,echo=0,link=$far &
socat_pid=$!
trap 'kill $meter_pid $socat_pid 2>/dev/null' EXIT INT TERM
while [ ! -e $far ] || [ ! -e $port ]; do sleep 0.1; done
exec 3<&0
mono "$dir/bin/Meter.exe" "$device" $far "$data" <&3 3<&- &
meter_pid=$!
wait $meter_pid
