#!/usr/bin/env bash
# Starts DORVONIA.exe as its users start it, against the stand-ins (README.md): seeds the stand-in drives C:\ and
# D:\ from the shipped data (stubs/seed-drives.sh), links "COM1" in the program's working folder to one end of a
# socat pty pair with the B310 controller stand-in (stubs/B310Sim) on the other end, and "COM4" likewise to its GSE
# scale stand-in, sets the Windows stand-ins (stubs/env.sh) and runs the program under Xvfb. What it started is
# stopped when the program ends.
# Usage: stubs/start-dorvonia.sh [B310Sim options, e.g. units=2 type=2]   (build first: dotnet build DORVONIA.slnx)
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
. "$top/stubs/env.sh"
run=$top/stubs/out/run
mkdir -p "$run"
"$top/stubs/seed-drives.sh" "$WINDRIVES" >/dev/null
env -u LD_PRELOAD socat pty,raw,echo=0,link="$run/COM1" pty,raw,echo=0,link="$run/SIM1" & socat_pid=$!
env -u LD_PRELOAD socat pty,raw,echo=0,link="$run/COM4" pty,raw,echo=0,link="$run/SIM4" & socat4_pid=$!
trap 'kill $sim_pid $scale_pid $socat_pid $socat4_pid 2>/dev/null' EXIT
while [ ! -e "$run/SIM1" ] || [ ! -e "$run/SIM4" ]; do sleep 0.1; done
env -u LD_PRELOAD mono "$top/stubs/B310Sim/bin/Debug/net48/B310Sim.exe" controller "$run/SIM1" "$@" > "$run/B310Sim.log" & sim_pid=$!
# each unit's controller opens the GSE scale on COM4
env -u LD_PRELOAD mono "$top/stubs/B310Sim/bin/Debug/net48/B310Sim.exe" scale "$run/SIM4" > "$run/ScaleSim.log" & scale_pid=$!
cd "$run"
xvfb-run -a mono "$top/003_DORVONIARalmeVo/src/bin/Debug/net48/DORVONIA.exe"
