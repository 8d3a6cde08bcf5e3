# Sourced by stubs/with-stubs.sh: the printer is Debian's CUPS with cups-pdf as the default
# printer "PDF", so what the program prints becomes a PDF in ~/PDF. Starts cupsd when none runs.
if ! lpstat -r 2>/dev/null | grep -qx "scheduler is running"; then
    cupsd -f >/dev/null 2>&1 &
    echo $! > "${CALIBRATE_STATE:-/tmp/calibrate-stubs}/cups.pid"
    for i in 1 2 3 4 5 6 7 8 9 10; do lpstat -r 2>/dev/null | grep -qx "scheduler is running" && break; sleep 0.5; done
fi
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
lpadmin -d PDF
