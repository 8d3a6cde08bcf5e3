# Points Calibrate's "GoogleEarthPath" setting (section "Settings") at the stand-in program
# googleearth in this folder, which stands in for Google Earth. Sourced by tests/run.sh and
# start.sh.
ge_dir="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
. "$ge_dir/../setting.sh"
calibrate_setting GoogleEarthPath "$ge_dir/googleearth"
unset ge_dir
