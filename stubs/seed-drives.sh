#!/bin/sh
# Seeds the stand-in Windows drives for DORVONIA: a WINDRIVES folder whose C/ and D/ subfolders stand for
# drives C:\ and D:\ (stubs/winhost.c maps X:\... paths there). It copies the data shipped with the main code
# (003_DORVONIARalmeVo/drives/C and drives/D: C:\DORVONIA\Locked\*.DEF, the alarm seed files, SERIALCFG\*.dcf,
# D:\Active\TSCalDone.txt) and the English screen texts BF310Eng.resources that the 003 build makes from
# drives/C/DORVONIA/BF310Eng.txt, to C:\DORVONIA\BF310Eng.resources. Files already in the folder (those the
# program wrote itself, e.g. D:\Active\CONTROL0.CFG) are left as they are; seed an empty folder for a first start.
# The panel's drive D holds the recipe folder D:\RECIPES from the start (empty until a recipe is saved; the backup
# copies it).
# The code names the same folders in two spellings (D:\Active and D:\ACTIVE, C:\DORVONIA and C:\dorvonia),
# which are one folder on Windows; the second spelling is made a link to the first.
# It also puts the built updater (004_FenneRio) at C:\DORVONIA\FENNERIO.EXE, where a software update takes it
# from, and the stand-in for the other programs the code starts (stubs/winprog.sh) at their Windows paths.
# Usage: stubs/seed-drives.sh WINDRIVES_DIR [BF310Eng.resources]
#   (default resources: the first BF310Eng.resources found under 003_DORVONIARalmeVo/src/bin)
set -e
here=$(cd "$(dirname "$0")/.." && pwd)
dest=${1:?usage: seed-drives.sh WINDRIVES_DIR [BF310Eng.resources]}
res=${2:-$(find "$here/003_DORVONIARalmeVo/src/bin" -name BF310Eng.resources 2>/dev/null | head -n 1)}
[ -f "$res" ] || { echo "seed-drives: BF310Eng.resources not found; build 003 first or name it" >&2; exit 1; }
# D:\Active\TSCalDone.txt (touch screen calibrated) comes with a new D:\Active only: deleted, it stays away, and the
# loader asks for the touch-screen calibration as on a first boot.
cal=$dest/D/Active/TSCalDone.txt
[ -e "$cal" ] || [ ! -d "$dest/D/Active" ] || nocal=1
mkdir -p "$dest/C" "$dest/D/RECIPES"
cp -R "$here/003_DORVONIARalmeVo/drives/C/." "$dest/C/"
cp -R "$here/003_DORVONIARalmeVo/drives/D/." "$dest/D/"
rm -f "$dest/C/DORVONIA/BF310Eng.txt"
cp "$res" "$dest/C/DORVONIA/BF310Eng.resources"
fr=$(find "$here/004_FenneRio/src/bin" -name FenneRio.exe 2>/dev/null | head -n 1)
[ -z "$fr" ] || install -m 755 "$fr" "$dest/C/DORVONIA/FENNERIO.EXE"
for p in Windows/System32/xAuto4PtsCal.exe "Program Files/EloTouchSystems/EloVa.exe" Program DORVONIA/ClockApp.exe \
         DORVONIA/QUAVOVEXUtility.exe Install/GPIOSetup.exe SUSIDRVR/Install.bat; do
    mkdir -p "$(dirname "$dest/C/$p")" && cp "$here/stubs/winprog.sh" "$dest/C/$p"
done
[ -z "$nocal" ] || rm -f "$cal"
[ -e "$dest/D/ACTIVE" ] || ln -s Active "$dest/D/ACTIVE"
[ -e "$dest/C/dorvonia" ] || ln -s DORVONIA "$dest/C/dorvonia"
echo "$dest"
