#!/usr/bin/env bash
# Builds SimpleOS into out/ (the three programs, the stand-ins and the shell's data);
# "./build.sh test" then runs the tests under Xvfb on a copy of that layout.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build SimpleOS.slnx -nologo -v q
gcc -shared -fPIC -O2 -o out/bin/coredll.Dll stubs/coredll/coredll.c
gcc -O2 -o out/bin/psShutXP.exe stubs/psShutXP/psShutXP.c
cp -r 002_kernel/Art 002_kernel/Applications 002_kernel/Icons out/
# The shell's state (its skin, the icons' places) stays from run to run.
cp -r -n 002_kernel/Desktop out/
cp -n 002_kernel/kernel.xml out/bin/
[ "${1:-}" = test ] || exit 0

rm -rf .test && cp -r out .test && rm -rf .test/Desktop .test/bin/kernel.xml
cp -n tests/bin/* .test/bin/
runner=$(dotnet nuget locals global-packages -l | sed 's/^[^/]*//')xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
export MONO_IOMAP=all
# on_screen N SIZE TRAIT-FILTER: the tests on an Xvfb screen of their own
on_screen() {
  Xvfb ":$1" -screen 0 "$2" -nolisten tcp >/dev/null 2>&1 & local server=$!
  for _ in $(seq 100); do [ -e "/tmp/.X11-unix/X$1" ] && break; sleep 0.1; done
  local rc=0
  DISPLAY=":$1" timeout 900 mono "$runner" .test/bin/SimpleOS.Tests.dll -noshadow -parallel none "${@:3}" || rc=$?
  kill "$server"
  return $rc
}
on_screen 91 480x640x24 -notrait Screen=Small
on_screen 95 240x320x24 -trait Screen=Small
