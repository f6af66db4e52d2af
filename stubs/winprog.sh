#!/bin/sh
# Stand-in for the Windows programs that DORVONIA starts with Shell(): the touch-screen calibration tools
# (C:\Windows\System32\xAuto4PtsCal.exe, C:\Program Files\EloTouchSystems\EloVa.exe), the volume control and the
# date/time panel (sndvol32.exe, Control.exe, found on Windows' PATH), C:\DORVONIA\ClockApp.exe,
# C:\DORVONIA\QUAVOVEXUtility.exe (exit to the OS) and the GPIO driver installers (C:\Install\GPIOSetup.exe,
# C:\SUSIDRVR\Install.bat). It prints on stderr which program was started with what arguments, and ends.
# stubs/seed-drives.sh puts it at those paths under WINDRIVES; stubs/cmd (on PATH) holds it under the names.
# Also at C:\Program: Windows runs an unquoted "C:\Program Files\x\y.exe" from the first space-separated
# prefix that names a program (Mono's Shell starts "C:\Program" with the rest as arguments); so does this.
case $0 in
"$WINDRIVES"/*) p=${0#"$WINDRIVES"/}; name=$(printf '%s:\\%s' "${p%%/*}" "${p#*/}" | tr / '\\') ;;
*) name=${0##*/} ;;
esac
if [ "$name" = 'C:\Program' ]; then
    p=$0
    while [ $# -gt 0 ]; do
        p="$p $(printf '%s' "$1" | tr '\\' /)"; shift
        [ -f "$p" ] && [ -x "$p" ] && exec "$p" "$@"
    done
fi
printf 'started %s%s\n' "$name" "${*:+ $*}" >&2
