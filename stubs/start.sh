#!/usr/bin/env bash
# Starts LanlaVia under Mono with the stand-ins of stubs/: the board on a pty linked at
# ${ELBENOR_PORT:-/dev/ttyUSB0} (run as root), the pty library and the serial event thread.
# It runs in the exe's folder, which holds the preset CSV and reflash.bat. Lines "x y" typed on
# standard input move the board's stick (about 4000 4000 at rest).
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
dotnet build -v q -nologo "$root/stubs/Stubs.vbproj" >/dev/null
dotnet build -v q -nologo "$root/src/LanlaVia.vbproj" >/dev/null
mkdir -p "$root/stubs/bin"; gcc -shared -fPIC -O2 -o "$root/stubs/bin/ptyshim.so" "$root/stubs/ptyshim.c" -ldl
cd "$root/src/bin/Debug/net48"
install -m 755 "$root/stubs/reflash.bat" reflash.bat
run=(env LD_PRELOAD="$root/stubs/bin/ptyshim.so" mono "$root/stubs/bin/Debug/net48/LanlaVia.Stubs.exe" "$PWD/LanlaVia.exe" "${ELBENOR_PORT:-/dev/ttyUSB0}")
if [ -n "${DISPLAY:-}" ]; then exec "${run[@]}"; else exec xvfb-run -a "${run[@]}"; fi
