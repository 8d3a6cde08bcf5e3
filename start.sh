#!/usr/bin/env bash
# The README start command: builds the program and runs Calibrate under Mono with the stand-ins
# of stubs/ started in a private network (stubs/with-stubs.sh), on $DISPLAY or, where there is
# none, under Xvfb.
set -eu
cd "$(dirname "$0")"
dotnet build src/Calibrate.vbproj -nologo -v q
dotnet build stubs/TotalStation/GsiResponder.vbproj -nologo -v q
if [ -n "${DISPLAY:-}" ]; then
    bash stubs/with-stubs.sh mono src/bin/Debug/net48/Calibrate.exe
else
    bash stubs/with-stubs.sh xvfb-run -a -s "-screen 0 1280x1024x24" mono src/bin/Debug/net48/Calibrate.exe
fi
