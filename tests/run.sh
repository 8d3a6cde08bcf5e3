#!/usr/bin/env bash
# The README test command: builds src/ and the tests, starts the stand-ins the tests use, and
# runs the tests under Mono and Xvfb. Ends with "N passed, N failed".
set -eu
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build tests/Calibrate.Tests.vbproj -nologo -v q
for s in stubs/*/start.sh; do [ -f "$s" ] && . "$s"; done
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
set +e
xvfb-run -a mono "$runner" tests/bin/Debug/net48/Calibrate.Tests.dll -noshadow -parallel none | tee /tmp/calibrate-tests.log
rc=${PIPESTATUS[0]}
set -e
for s in stubs/*/stop.sh; do [ -f "$s" ] && . "$s"; done
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' /tmp/calibrate-tests.log |
    { read t e f; echo "$((t - e - f)) passed, $((e + f)) failed"; }
exit $rc
