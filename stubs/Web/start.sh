# Sourced by start.sh and tests/run.sh inside the private network (stubs/net.sh): starts the web
# stand-in on 127.0.0.1:8080 and, with a certificate Mono trusts, https on port 443.
calibrate_web=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
calibrate_tls=${CALIBRATE_STATE:-/tmp/calibrate-stubs}/tls
if [ ! -f "$calibrate_tls/server.pem" ]; then
    mkdir -p "$calibrate_tls"
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=www.survey.example" \
        -addext "subjectAltName=DNS:www.survey.example" \
        -keyout "$calibrate_tls/server.key" -out "$calibrate_tls/server.pem" 2>/dev/null
fi
cert-sync --quiet --user "$calibrate_tls/server.pem" >/dev/null
/usr/bin/python3 "$calibrate_web/server.py" "$calibrate_web/www" "$calibrate_tls/server.pem" "$calibrate_tls/server.key" >/dev/null 2>&1 &
echo $! > "${CALIBRATE_STATE:-/tmp/calibrate-stubs}/web.pid"
