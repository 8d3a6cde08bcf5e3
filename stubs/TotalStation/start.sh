# Stand-in for the Leica total station on a serial port (sourced by tests/run.sh and start.sh;
# stop.sh stops it). socat makes a pseudo-terminal pair: Calibrate opens one end, the link
# $CALIBRATE_STATE/ts/ttyTS, and the GSI responder (Responder.vb, run with mono) answers at the
# other end from the values in $CALIBRATE_STATE/ts/device.txt (a fresh copy of device.txt). The
# "ComPort" setting of Calibrate (section "Settings", in Mono's registry) is pointed at the link,
# and LD_PRELOAD gives Mono the ptyshim, without which its SerialPort cannot open a pty.
ts_dir=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
ts_run=${CALIBRATE_STATE:-/tmp/calibrate-stubs}/ts
mkdir -p "$ts_run" "$ts_dir/bin"
if [ ! -f "$ts_dir/bin/ptyshim.so" ] || [ "$ts_dir/ptyshim.c" -nt "$ts_dir/bin/ptyshim.so" ]; then
    gcc -shared -fPIC -O2 -o "$ts_dir/bin/ptyshim.so" "$ts_dir/ptyshim.c" -ldl
fi
ts_exe=$ts_dir/bin/Debug/net48/GsiResponder.exe
if [ ! -f "$ts_exe" ] || [ "$ts_dir/Responder.vb" -nt "$ts_exe" ]; then
    dotnet build "$ts_dir/GsiResponder.vbproj" -nologo -v q >/dev/null
fi
if [ -f "$ts_run/socat.pid" ]; then kill "$(cat "$ts_run/socat.pid")" 2>/dev/null || true; fi
cp "$ts_dir/device.txt" "$ts_run/device.txt"
rm -f "$ts_run/ttyTS"
socat pty,link="$ts_run/ttyTS",rawer EXEC:"mono $ts_exe $ts_run/device.txt" \
    </dev/null >/dev/null 2>"$ts_run/socat.log" &
echo $! >"$ts_run/socat.pid"
for ts_i in $(seq 50); do if [ -e "$ts_run/ttyTS" ]; then break; fi; sleep 0.1; done

# GetSetting("Calibrate", "Settings", "ComPort") reads the link.
. "$ts_dir/../setting.sh"
calibrate_setting ComPort "$ts_run/ttyTS"

export LD_PRELOAD="$ts_dir/bin/ptyshim.so${LD_PRELOAD:+ $LD_PRELOAD}"
unset ts_dir ts_run ts_exe ts_i
