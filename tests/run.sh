#!/usr/bin/env bash
# Runs the tests (README) under the stand-ins (stubs/env.sh) and Xvfb; build first (dotnet build DORVONIA.slnx).
# The setup screen's tests open DORVONIA's main window as the start tests do, and a main window ends its process
# when it goes (frmMain's Closing calls End), so they run in a test process of their own.
# The number pad and keyboard tests (EntryDialogTests) open one likewise, in a process of their own.
# The SCADA link tests (ScadaLinkTests) set up the library's one SCADA port from a fresh start.
# The loop kind tests (LoopKindTests) open the main window too, in a process of their own.
# The add-loop tests (AddLoopTests) open the main window too, in a process of their own.
# The setup screen's Save, Load Default and hardware list tests (FactoryDefaultsTests) likewise.
# The alarm tests (AlarmTests) open the main window too, in a process of their own.
# The Calibrate and Pumps screens' tests (CalibrationTests, PumpTests) likewise.
set -eo pipefail
cd "$(dirname "$0")/.."
. stubs/env.sh
own="SetupScreenTests EntryDialogTests ScadaLinkTests LoopKindTests GaugeTests AddLoopTests FactoryDefaultsTests AlarmTests CalibrationTests PumpTests"
rest=$(for c in $own; do printf '&FullyQualifiedName!~%s' "$c"; done)
# A group in which no test ends for 5 minutes is stopped and the test named (vstest's blame), and one still running
# after 15 minutes is stopped too; a group stopped so runs once more, while a failing test fails the run.
group() {
    local log
    log=$(mktemp)
    for try in 1 2; do
        if timeout -k 30 900 xvfb-run -a dotnet test DORVONIA.slnx --no-build --blame-hang-timeout 5m --blame-hang-dump-type none --filter "$1" 2>&1 | tee "$log"; then
            break
        fi
        [ "${PIPESTATUS[0]}" = 124 ] || grep -q "inactivity time" "$log" && [ $try = 1 ] || { rm -f "$log"; return 1; }
        echo "run.sh: the group $1 stopped with a test that did not end; once more"
    done
    rm -f "$log"
}
group "${rest#&}"
for c in $own; do
    group "FullyQualifiedName~$c"
done
