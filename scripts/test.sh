#!/usr/bin/env bash
# Builds the solution, runs every test assembly under Mono with xunit's console runner,
# and prints the closing line "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build CITAD.sln -nologo -v:q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
passed=0; failed=0
for t in tests/*/bin/Debug/*.Tests.dll tests/*/bin/Debug/*.Tests.VB.dll; do
  [ -f "$t" ] || continue
  out=$(xvfb-run -a mono "$runner" "$t" -parallel none -noshadow 2>&1); rc=$?
  echo "$out" | grep -vE '^\s*$'
  line=$(echo "$out" | grep -E '^=== TEST EXECUTION SUMMARY' -A 20 | grep -E 'Total: ' | tail -1)
  total=$(echo "$line" | sed -nE 's/.*Total: ([0-9]+).*/\1/p'); fail=$(echo "$line" | sed -nE 's/.*Failed: ([0-9]+).*/\1/p')
  err=$(echo "$line" | sed -nE 's/.*Errors: ([0-9]+).*/\1/p')
  if [ -z "$total" ]; then failed=$((failed+1)); continue; fi
  passed=$((passed+total-fail-${err:-0})); failed=$((failed+fail+${err:-0}))
  [ $rc -eq 0 ] || [ "$fail" -gt 0 ] || failed=$((failed+1))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
