# Sourced by start.sh and tests/run.sh inside the private network (stubs/net.sh): Debian's
# pyftpdlib as the FTP server of BASE FTP and of ftp.survey.example, anonymous with write access,
# its root in $CALIBRATE_STATE/ftp with a writable incoming/reports.
calibrate_ftp=${CALIBRATE_STATE:-/tmp/calibrate-stubs}/ftp
mkdir -p "$calibrate_ftp/incoming/reports"
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 21 -w -d "$calibrate_ftp" >/dev/null 2>&1 &
echo $! > "${CALIBRATE_STATE:-/tmp/calibrate-stubs}/ftp.pid"
