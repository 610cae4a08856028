#!/usr/bin/env bash
# Builds the solution and runs every test project under Mono and Xvfb, one project at a time (one slow fixture's tests side by
# side), each run under a time limit.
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
tmp=$(mktemp -d)
passed=0; failed=0; rc=0
# runs the tests of $1 that the NUnit filter $2 (none when empty) selects, on X display $3 or the next free one, into $tmp/$4;
# the limit ends a project that hangs; a run with no result (a crash, or the NUnit agent closing its connection while it
# stops, seen now and then under Mono after every test had run) runs up to twice more, then counts as failed
run() {
  local args=(); [ -z "$2" ] || args=(--where "$2")
  for try in 1 2 3; do
    # Mono's file dialog opens where the last one closed: a folder an earlier test deleted would block it
    rm -f "$HOME/.mono/mwf_config"
    timeout -k 30 "${TEST_TIMEOUT:-1800}" xvfb-run -a -n "$3" mono "$runner" "$1" ${args[@]+"${args[@]}"} --noresult --noheader >"$tmp/$4" 2>&1
    echo $? >"$tmp/$4.rc"
    grep -qE '^\s*Test Count:' "$tmp/$4" && break
  done
}
# adds the totals of the run $2 of the tests in $1 and prints its output
count() {
  cat "$tmp/$2"
  local r summary p f
  r=$(cat "$tmp/$2.rc")
  summary=$(grep -E '^\s*Test Count:' "$tmp/$2" | tail -1)
  p=$(echo "$summary" | sed -n 's/.*Passed: \([0-9]*\).*/\1/p')
  f=$(echo "$summary" | sed -n 's/.*Failed: \([0-9]*\).*/\1/p')
  if [ -z "$summary" ]; then echo "$1: no result (exit $r)"; f=1; r=1; fi
  passed=$((passed + ${p:-0})); failed=$((failed + ${f:-0}))
  [ "$r" = 0 ] || rc=1
}
for dll in tests/*/bin/Release/*.Tests.dll; do
  case "$dll" in
  *EDGE.CustomForms.Tests.dll)
    # FieldSampleAndActivityFormsTests opens the format in every test, and under Mono each opening is slower in a process
    # that has opened it before: its tests are shared out among processes (one a processor, at least four) that run side
    # by side, each in its own copy of the test folder (the tests delete its settings.xml) and on its own X display;
    # the rest of the project runs in one more process
    fixture=EDGE.CustomForms.Tests.FieldSampleAndActivityFormsTests
    xvfb-run -a mono "$runner" "$dll" --where "class == $fixture" "--explore=$tmp/list;format=cases" --noheader >/dev/null 2>&1
    n=$(nproc); [ "$n" -ge 4 ] || n=4; chunks=()
    for ((i = 0; i < n; i++)); do
      where=$(awk -v n="$n" -v i="$i" 'NF && NR % n == i { printf "%stest == %s", (s++ ? " || " : ""), $0 }' "$tmp/list")
      [ -n "$where" ] || continue
      mkdir -p "$tmp/dir$i"; cp -r "$(dirname "$dll")/." "$tmp/dir$i"
      run "$tmp/dir$i/$(basename "$dll")" "$where" $((100 + 10 * i)) "chunk$i" &
      chunks+=("chunk$i")
    done
    wait
    [ ${#chunks[@]} -gt 0 ] || { echo "$dll: no tests listed in $fixture"; rc=1; }
    for c in ${chunks[@]+"${chunks[@]}"}; do count "$dll" "$c"; done
    run "$dll" "class != $fixture" 99 rest; count "$dll" rest;;
  *) run "$dll" "" 99 all; count "$dll" all;;
  esac
done
rm -rf "$tmp"
echo "$passed passed, $failed failed"
exit $rc
