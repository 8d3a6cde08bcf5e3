kill "$(cat "${CALIBRATE_STATE:-/tmp/calibrate-stubs}/web.pid")" 2>/dev/null || true
