#!/bin/sh
# Builds the whole solution and the meter stand-in and runs all tests (C# and VB) under Mono, in a virtual display.
set -e
cd "$(dirname "$0")"
dotnet build CYTANIX.slnx -nologo -v q
stubs/Meter/start-meter.sh build
RUNNER=$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
export MONO_IOMAP=all
xvfb-run -a -s "-screen 0 1400x900x24" env LD_PRELOAD="$PWD/stubs/Meter/bin/libptyshim.so" mono "$RUNNER" \
  tests/JalvanorCYTANIX.Tests/bin/Debug/net48/JalvanorCYTANIX.Tests.dll \
  tests/JalvanorCYTANIX.VBTests/bin/Debug/net48/JalvanorCYTANIX.VBTests.dll -noshadow -parallel none "$@"
