#!/usr/bin/env bash
# Runs a command in a private network namespace (unshare -mn) with the stand-ins of stubs/
# started: stubs/net.sh gives the code's fixed server names 127.0.0.1, then each
# stubs/*/start.sh starts its stand-in; each stubs/*/stop.sh stops it when the command ends.
# Usage: bash stubs/with-stubs.sh COMMAND [ARGS...]
set -eu
cd "$(dirname "$0")/.."
export CALIBRATE_STATE=${CALIBRATE_STATE:-/tmp/calibrate-stubs}
export MONO_IOMAP=all
export MONO_HELP_VIEWER=xchm
mkdir -p "$CALIBRATE_STATE"
exec unshare -mn bash -c '
    . stubs/net.sh
    for s in stubs/*/start.sh; do . "$s"; done
    sleep 2
    set +e
    "$@"
    rc=$?
    for s in stubs/*/stop.sh; do . "$s"; done
    exit $rc' with-stubs "$@"
