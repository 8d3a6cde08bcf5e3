# Sourced inside `unshare -mn`: brings up the loopback of the private network and gives the
# fixed server names of the code (www.survey.example, ftp.survey.example) the address 127.0.0.1,
# so the stand-ins on this machine answer for them.
ip link set lo up
calibrate_hosts=${CALIBRATE_STATE:-/tmp/calibrate-stubs}/hosts
mkdir -p "$(dirname "$calibrate_hosts")"
{ cat /etc/hosts; echo "127.0.0.1 www.survey.example ftp.survey.example"; } > "$calibrate_hosts"
mount --bind "$calibrate_hosts" /etc/hosts
