#!/usr/bin/env bash
# Builds the whole solution and runs every test assembly under tests/ with xunit's console runner
# on mono, on one Xvfb display; ends with one line "N passed, N failed".
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build Embedded.sln -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
mkdir -p out && rm -f out/*.xml
# One X server for the whole run (the WinForms tests need a display); -noreset: it does not reset, refusing
# connections for a moment, each time the last test process leaves it.
if [ -z "${DISPLAY:-}" ]; then
  display=:$((90 + RANDOM % 400))
  Xvfb $display -screen 0 1280x1024x24 -nolisten tcp -noreset >/dev/null 2>&1 &
  xvfb=$!
  trap 'kill $xvfb 2>/dev/null' EXIT
  export DISPLAY=$display
  sleep 2
fi
passed=0; failed=0; status=0; bad=""
for name in $(grep -o 'tests[\\/][^"]*\.Tests\.[cv][sb]proj' Embedded.sln | sed 's#.*[\\/]##; s#\.[cv][sb]proj$##'); do
  dll=tests/$name/bin/Debug/net48/$name.dll
  # 022's tests drive the live HMI (one per process): each test class runs in a process of its own.
  units="-"
  [ "$name" = 022_SeldaVex.Tests ] && units=$(sed -n 's/^Public Class \([A-Za-z0-9_]*\).*/SeldaVex.Tests.\1/p' tests/$name/*.vb)
  for unit in $units; do
    xml=out/$name.xml; filter=""
    [ "$unit" = "-" ] || { xml=out/$name.$unit.xml; filter="-class $unit"; }
    # A run that hangs (300 s), dies before writing its results, or fails gets up to two more, each one named here:
    # the HMI's refresh timers, synchronous engine reads and Invoke calls race under mono.
    for try in 1 2 3; do
      rm -f "$xml"
      timeout -k 10 300 mono "$runner" "$dll" $filter -noshadow -nologo -parallel none -xml "$xml"; rc=$?
      [ $rc -eq 0 ] && [ -f "$xml" ] && break
      echo "RETRY: $name $unit run $try ended with exit $rc"
    done
    [ $rc -eq 0 ] || status=1
    pkill -f 'EngineStandIn.exe --port [0-9]* --data .*SeldaVexTests_' 2>/dev/null   # left by a killed run
    if [ -f "$xml" ]; then
      p=$(grep -o 'passed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9)
      f=$(grep -o 'failed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9)
      passed=$((passed + ${p:-0})); failed=$((failed + ${f:-0}))
      [ "${f:-0}" -eq 0 ] || bad="$bad $name"
    else
      failed=$((failed + 1)); status=1; bad="$bad $name(no-results)"
    fi
  done
done
[ -z "$bad" ] || echo "failing:$bad"
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && exit $status || exit 1
