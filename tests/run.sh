#!/usr/bin/env bash
# The README test command: builds src/ and the tests, then runs the tests under Mono and Xvfb
# with the stand-ins of stubs/ started (stubs/with-stubs.sh). Ends with "N passed, N failed", or
# names the test still running when the run is stopped after 15 minutes.
set -eu
cd "$(dirname "$0")/.."
dotnet build tests/Calibrate.Tests.vbproj -nologo -v q
dotnet build stubs/TotalStation/GsiResponder.vbproj -nologo -v q
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
# A home and a stand-in folder of the run's own: the settings (Mono's registry), the trusted
# certificate and the stand-ins' files start empty, whatever earlier runs of the program left.
export HOME=$(mktemp -d) CALIBRATE_STATE=$(mktemp -d)
set +e
timeout -k 10 900 bash stubs/with-stubs.sh xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" \
    tests/bin/Debug/net48/Calibrate.Tests.dll -noshadow -parallel none -verbose | tee /tmp/calibrate-tests.log
rc=${PIPESTATUS[0]}
set -e
if [ "$rc" = 124 ] || [ "$rc" = 137 ]; then
    echo "Stopped after 15 minutes in: $(grep '\[STARTING\]' /tmp/calibrate-tests.log | tail -n 1 | sed 's/^ *//')"
    exit 1
fi
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' /tmp/calibrate-tests.log |
    { read t e f; echo "$((t - e - f)) passed, $((e + f)) failed"; }
exit $rc
