# Stops the total station stand-in that start.sh started (socat, and with it the responder).
if [ -f /tmp/calibrate-ts/socat.pid ]; then
    kill "$(cat /tmp/calibrate-ts/socat.pid)" 2>/dev/null || true
    rm -f /tmp/calibrate-ts/socat.pid
fi
