# Stops the total station stand-in that start.sh started (socat, and with it the responder).
ts_run=${CALIBRATE_STATE:-/tmp/calibrate-stubs}/ts
if [ -f "$ts_run/socat.pid" ]; then
    kill "$(cat "$ts_run/socat.pid")" 2>/dev/null || true
    rm -f "$ts_run/socat.pid"
fi
unset ts_run
