#!/usr/bin/env bash
# Builds the solution and runs every test project under Mono and Xvfb.
# Prints the NUnit totals and one line "N passed, N failed"; exits non-zero when the build or a test fails.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build EDGE.sln -c Release -nologo -v quiet || { echo "build failed"; exit 1; }
# Mono cannot open a pseudo-terminal as a serial port: the device tests run with stubs/Devices/ptymodem.c preloaded.
shim=$(python3 stubs/Devices/device.py --shim) || { echo "shim build failed"; exit 1; }
export LD_PRELOAD="$shim"
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe"
dlls=$(ls tests/*/bin/Release/*.Tests.dll)
log=$(mktemp)
xvfb-run -a mono "$runner" $dlls --noresult --noheader 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
summary=$(grep -E '^\s*Test Count:' "$log" | tail -1)
passed=$(echo "$summary" | sed -n 's/.*Passed: \([0-9]*\).*/\1/p')
failed=$(echo "$summary" | sed -n 's/.*Failed: \([0-9]*\).*/\1/p')
echo "${passed:-0} passed, ${failed:-0} failed"
rm -f "$log"
[ -n "$summary" ] || exit 1
exit $rc
