#!/bin/sh
# Starts the built AIFP2.exe under Mono with the host stand-ins of stubs/: on the first start it
# copies the simulator installs (FS9, FSX, ProgramData) to Sims/ beside the exe, so runs never
# change the repository; then it writes the registry values, the FSX.cfg path and the update
# server (update-server.sh, started beside the program) in AIFP.ini and the C:\ProgramData link
# for FSX's scenery.cfg.
set -eu
repo=$(cd "$(dirname "$0")/.." && pwd -P)
exe_dir="$repo/src/bin/Debug/net48"
sims="$exe_dir/Sims"
[ -d "$sims" ] || { mkdir -p "$sims"; cp -a "$repo/stubs/FS9" "$repo/stubs/FSX" "$repo/stubs/ProgramData" "$sims/"; }
sh "$repo/stubs/setup-registry.sh" "$sims" >/dev/null
cd "$exe_dir"
# A new AIFP.ini keeps the program's default of drawing missing aircraft red: a missing key reads
# as off, and the program itself saves that option (on) as "No-Show Missing ACs=True". Likewise
# its default repaint folder, the Repaints folder beside the exe (a missing key reads as "").
[ -f AIFP.ini ] || printf 'No-Show Missing ACs=True\r\nDefault Repaint Folder=%s\\Repaints\r\n' "$exe_dir" > AIFP.ini
grep -q '^Manual Path to FSX.cfg=.' AIFP.ini 2>/dev/null || printf 'Manual Path to FSX.cfg=%s\r\n' "$sims/FSX/FSX.cfg" >> AIFP.ini
# The update check (at every start unless "No Automatic Updates=True", and Help's "Check for
# Update") asks "Update Server" instead of the maker's address: the stand-in of update-server.sh.
grep -q '^Update Server=[^[:space:]]' AIFP.ini 2>/dev/null || { sed -i '/^Update Server=/d' AIFP.ini 2>/dev/null || :
  printf 'Update Server=http://127.0.0.1:%s\r\n' "${AIFP_UPDATE_PORT:-8765}" >> AIFP.ini; }
mkdir -p C: && ln -sfn "$sims/ProgramData" C:/ProgramData
ln -sfn C:/ProgramData/Microsoft/FSX/scenery.cfg 'C:\ProgramData\Microsoft\FSX\scenery.cfg'
# libgdiplus opens image files by their literal name (no MONO_IOMAP): the header logo
# "<exe folder>\AIFP.gif" (or "\airlinelogo.gif") is linked under that name beside the exe folder.
for f in AIFP.gif airlinelogo.gif; do ln -sfn "net48/$f" "../net48\\$f"; done
export MONO_IOMAP=all
# The update server stand-in runs while the program does (one already on the port is kept).
sh "$repo/stubs/update-server.sh" >/dev/null 2>&1 & server=$!
if [ -z "${DISPLAY:-}" ]; then xvfb-run -a mono AIFP2.exe || :; else mono AIFP2.exe || :; fi
kill "$server" 2>/dev/null || :
