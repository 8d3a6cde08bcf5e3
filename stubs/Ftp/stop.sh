kill "$(cat "${CALIBRATE_STATE:-/tmp/calibrate-stubs}/ftp.pid")" 2>/dev/null || true
