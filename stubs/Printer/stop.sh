if [ -f "${CALIBRATE_STATE:-/tmp/calibrate-stubs}/cups.pid" ]; then
    kill "$(cat "${CALIBRATE_STATE:-/tmp/calibrate-stubs}/cups.pid")" 2>/dev/null || true
    rm -f "${CALIBRATE_STATE:-/tmp/calibrate-stubs}/cups.pid"
fi
