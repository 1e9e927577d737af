#!/bin/sh
# Starts the built AIFP2.exe under Mono with the host stand-ins of stubs/: on the first start it
# copies the simulator installs (FS9, FSX, ProgramData) to Sims/ beside the exe, so runs never
# change the repository; then it writes the registry values, the FSX.cfg path in AIFP.ini and
# the C:\ProgramData link for FSX's scenery.cfg, and puts the desktop stand-in first on PATH.
set -eu
repo=$(cd "$(dirname "$0")/.." && pwd -P)
exe_dir="$repo/src/bin/Debug/net48"
sims="$exe_dir/Sims"
[ -d "$sims" ] || { mkdir -p "$sims"; cp -a "$repo/stubs/FS9" "$repo/stubs/FSX" "$repo/stubs/ProgramData" "$sims/"; }
sh "$repo/stubs/setup-registry.sh" "$sims" >/dev/null
cd "$exe_dir"
grep -q '^Manual Path to FSX.cfg=.' AIFP.ini 2>/dev/null || printf 'Manual Path to FSX.cfg=%s\r\n' "$sims/FSX/FSX.cfg" >> AIFP.ini
mkdir -p C: && ln -sfn "$sims/ProgramData" C:/ProgramData
ln -sfn C:/ProgramData/Microsoft/FSX/scenery.cfg 'C:\ProgramData\Microsoft\FSX\scenery.cfg'
export PATH="$repo/stubs/bin:$PATH" MONO_IOMAP=all
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a mono AIFP2.exe; else exec mono AIFP2.exe; fi
