# Points Calibrate's "GoogleEarthPath" setting (section "Settings") at the stand-in program
# googleearth in this folder, which stands in for Google Earth. Sourced by tests/run.sh and
# start.sh. Mono keeps GetSetting/SaveSetting values in its registry, one values.xml per section
# (folder names lower case); the value is replaced there, the section's other values are kept.
ge_dir="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
ge_reg="$HOME/.mono/registry/CurrentUser/software/vb and vba program settings/calibrate/settings"
mkdir -p "$ge_reg"
[ -f "$ge_reg/values.xml" ] || printf '<values>\n</values>\n' > "$ge_reg/values.xml"
# an old value on one line or, as Mono writes it, on two
sed -i -e '/<value name="GoogleEarthPath".*<\/value>/d' -e '/<value name="GoogleEarthPath"/,/<\/value>/d' "$ge_reg/values.xml"
sed -i "s|</values>|<value name=\"GoogleEarthPath\" type=\"string\">$ge_dir/googleearth</value>\n</values>|" "$ge_reg/values.xml"
unset ge_dir ge_reg
