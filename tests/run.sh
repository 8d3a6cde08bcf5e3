#!/usr/bin/env bash
# The README test command: builds src/ and the tests, then runs the tests under Mono and Xvfb
# with the stand-ins of stubs/ started (stubs/with-stubs.sh). Ends with "N passed, N failed".
set -eu
cd "$(dirname "$0")/.."
dotnet build tests/Calibrate.Tests.vbproj -nologo -v q
dotnet build stubs/TotalStation/GsiResponder.vbproj -nologo -v q
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
set +e
bash stubs/with-stubs.sh xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" \
    tests/bin/Debug/net48/Calibrate.Tests.dll -noshadow -parallel none | tee /tmp/calibrate-tests.log
rc=${PIPESTATUS[0]}
set -e
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' /tmp/calibrate-tests.log |
    { read t e f; echo "$((t - e - f)) passed, $((e + f)) failed"; }
exit $rc
