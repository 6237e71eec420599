#!/usr/bin/env bash
# The one test command: builds everything, starts the local test servers, runs every test assembly under Mono
# and prints "N passed, N failed". Exits non-zero on a build error or a failed test.
cd "$(dirname "$0")/.."
dotnet build MELDEMEX.slnx -nologo -v q -clp:ErrorsOnly || exit 1
bash tests/servers.sh
export MONO_IOMAP=all
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
pass=0; fail=0
for dll in tests/*/bin/Debug/*.Tests.dll; do
  out=$(timeout 1500 xvfb-run -a mono "$runner" "$dll" -noshadow 2>&1); rc=$?
  echo "$out"
  line=$(echo "$out" | grep -E 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+' | tail -1)
  if [ -z "$line" ]; then echo "no result from $dll (exit $rc)"; fail=$((fail + 1)); continue; fi
  read -r total errors failed skipped <<< "$(echo "$line" | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/')"
  pass=$((pass + total - failed - skipped)); fail=$((fail + failed + errors))
done
echo "$pass passed, $fail failed"
[ "$fail" -eq 0 ]
