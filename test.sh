#!/usr/bin/env bash
# Builds the solution and runs every test project under Mono and Xvfb, one project at a time, each under a time limit.
# Prints each project's NUnit totals and one line "N passed, N failed"; exits non-zero when the build or a test fails.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
# a native crash (e.g. libgdiplus aborting) ends the process at once: no gdb backtrace, no crash file
export MONO_DEBUG=no-gdb-backtrace MONO_CRASH_NOFILE=1
dotnet build EDGE.sln -c Release -nologo -v quiet || { echo "build failed"; exit 1; }
# Mono cannot open a pseudo-terminal as a serial port: the device tests run with stubs/Devices/ptymodem.c preloaded.
shim=$(python3 stubs/Devices/device.py --shim) || { echo "shim build failed"; exit 1; }
export LD_PRELOAD="$shim"
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe"
log=$(mktemp)
passed=0; failed=0; rc=0
for dll in tests/*/bin/Release/*.Tests.dll; do
  # FieldSampleAndActivityFormsTests opens the format in every test, and under Mono each opening is slower in a process
  # that has opened it before: it runs in a process of its own, the rest of its project in another
  wheres=("")
  case "$dll" in *EDGE.CustomForms.Tests.dll) fixture=EDGE.CustomForms.Tests.FieldSampleAndActivityFormsTests; wheres=("class == $fixture" "class != $fixture");; esac
  for where in "${wheres[@]}"; do
  args=(); [ -z "$where" ] || args=(--where "$where")
  # the limit ends a project that hangs; a project with no result (a crash, or the NUnit agent closing its connection
  # while it stops, seen now and then under Mono after every test had run) runs up to twice more, then counts as failed
  for try in 1 2 3; do
    # Mono's file dialog opens where the last one closed: a folder an earlier test deleted would block it
    rm -f "$HOME/.mono/mwf_config"
    timeout -k 30 "${TEST_TIMEOUT:-1800}" xvfb-run -a mono "$runner" "$dll" ${args[@]+"${args[@]}"} --noresult --noheader >"$log" 2>&1
    r=$?
    cat "$log"
    summary=$(grep -E '^\s*Test Count:' "$log" | tail -1)
    [ -z "$summary" ] || break
  done
  p=$(echo "$summary" | sed -n 's/.*Passed: \([0-9]*\).*/\1/p')
  f=$(echo "$summary" | sed -n 's/.*Failed: \([0-9]*\).*/\1/p')
  if [ -z "$summary" ]; then echo "$dll: no result (exit $r)"; f=1; r=1; fi
  passed=$((passed + ${p:-0})); failed=$((failed + ${f:-0}))
  [ "$r" = 0 ] || rc=1
  done
done
rm -f "$log"
echo "$passed passed, $failed failed"
exit $rc
