#!/usr/bin/env bash
# The README start command: builds the program, starts the stand-ins of stubs/ and runs
# Calibrate under Mono, on $DISPLAY or, where there is none, under Xvfb.
set -eu
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build src/Calibrate.vbproj -nologo -v q
for s in stubs/*/start.sh; do [ -f "$s" ] && . "$s"; done
if [ -n "${DISPLAY:-}" ]; then
    mono src/bin/Debug/net48/Calibrate.exe
else
    xvfb-run -a mono src/bin/Debug/net48/Calibrate.exe
fi
