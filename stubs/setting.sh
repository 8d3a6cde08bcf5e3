# Sourced by the stand-ins' start.sh: calibrate_setting NAME VALUE sets the program's setting
# NAME (GetSetting("Calibrate", "Settings", NAME)) in Mono's registry, where Mono keeps VB
# settings as one values.xml per section (folder names lower case); the section's other values
# are kept.
calibrate_setting() {
    local reg="$HOME/.mono/registry/CurrentUser/software/vb and vba program settings/calibrate/settings"
    mkdir -p "$reg"
    [ -f "$reg/values.xml" ] || printf '<values>\n</values>\n' > "$reg/values.xml"
    SETTING_NAME="$1" SETTING_VALUE="$2" perl -0pi -e \
        's{<value name="\Q$ENV{SETTING_NAME}\E"[^>]*>[^<]*</value>\s*}{}g;
         s{</values>}{<value name="$ENV{SETTING_NAME}" type="string">$ENV{SETTING_VALUE}</value>\n</values>}' \
        "$reg/values.xml"
}
