#!/usr/bin/env bash
# Starts the test database, builds every part and runs all tests under mono and Xvfb; ends with the
# line "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
bash tests/db-setup.sh || exit 1
dotnet build WelleRia.sln -v quiet -nologo -clp:ErrorsOnly || exit 1
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
# The programs keep their settings in Mono's registry under HOME: the tests get a HOME of their own.
export HOME="$PWD/artifacts/home"; rm -rf "$HOME"; mkdir -p "$HOME"
passed=0; failed=0
for dll in artifacts/bin/*.Tests/debug/*.Tests.dll; do
  # A runner that ends without its summary (display or runtime gone) is shown and run once more.
  for attempt in 1 2; do
    xvfb-run -a mono "$runner" "$dll" -noshadow > artifacts/last-test.log 2>&1
    grep -q "Total:" artifacts/last-test.log && break
    echo "no summary from $dll (run $attempt):"; tail -30 artifacts/last-test.log
  done
  grep -E "\[FAIL\]|Assert|Expected|Actual|Total:" artifacts/last-test.log
  total=$(grep -oE "Total: [0-9]+" artifacts/last-test.log | grep -oE "[0-9]+" | tail -1)
  bad=$(grep -oE "(Errors|Failed): [0-9]+" artifacts/last-test.log | grep -oE "[0-9]+" | awk '{s+=$1} END {print s+0}')
  [ -n "$total" ] || { total=1; bad=1; }
  passed=$((passed + total - bad)); failed=$((failed + bad))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
