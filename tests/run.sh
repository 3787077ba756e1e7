#!/usr/bin/env bash
# Builds the program, the stand-ins and the tests, then runs the tests under Mono on a screen
# (Xvfb where there is no $DISPLAY) with the pty library of stubs/. Run as root (the board's port
# is linked under /dev).
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
dotnet build -v q -nologo "$root/tests/LanlaVia.Tests.vbproj" >/dev/null
mkdir -p "$root/stubs/bin"
gcc -shared -fPIC -O2 -o "$root/stubs/bin/ptyshim.so" "$root/stubs/ptyshim.c" -ldl
packages=$(dotnet nuget locals global-packages -l | sed "s/^global-packages: *//")
runner=$(ls "$packages"/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
run=(timeout -k 10 1200 env LD_PRELOAD="$root/stubs/bin/ptyshim.so" mono "$runner" "$root/tests/bin/Debug/net48/LanlaVia.Tests.dll" -parallel none -noshadow -noappdomain)
[ -n "${DISPLAY:-}" ] || run=(xvfb-run -a "${run[@]}")
set +e
"${run[@]}" 2>&1 | tee /tmp/lanlavia-tests.log
rc=${PIPESTATUS[0]}
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' /tmp/lanlavia-tests.log |
  tail -n 1 | { read -r total errors failed skipped && echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed, $skipped skipped"; }
exit "$rc"
