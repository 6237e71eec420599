#!/usr/bin/env bash
# The one test command: builds everything, starts the local test servers, runs every test assembly under Mono
# and prints "N passed, N failed". Exits non-zero on a build error or a failed test.
# MELDEMEX's tests each start the program's window, threads and temp files: each runs in a process of its own.
cd "$(dirname "$0")/.."
dotnet build MELDEMEX.slnx -nologo -v q -clp:ErrorsOnly || exit 1
bash tests/servers.sh
export MONO_IOMAP=all
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
# The settings store (Mono keeps it under HOME) starts empty, as on a new machine.
export HOME=$(mktemp -d)
pass=0; fail=0; display=100
run() { # dll [xunit filter...]
  # The runner may not exit by itself (threads of closed windows): it is stopped once it has printed its totals.
  log=$(mktemp)
  # Each test looks for a free display from a number of its own: the last test's Xvfb may still hold its number.
  setsid timeout 600 xvfb-run -n $display -a mono "$runner" "$@" -noshadow -noappdomain > "$log" 2>&1 &
  pid=$!; display=$((display + 1))
  while kill -0 $pid 2>/dev/null && ! grep -qE 'Total: [0-9]+, Errors' "$log"; do sleep 1; done
  kill -- -$pid 2>/dev/null; wait $pid 2>/dev/null
  out=$(cat "$log"); rm -f "$log"
  echo "$out"
  line=$(echo "$out" | grep -E 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+' | tail -1)
  if [ -z "$line" ]; then echo "no result from $*"; fail=$((fail + 1)); return; fi
  read -r total errors failed skipped <<< "$(echo "$line" | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/')"
  pass=$((pass + total - failed - skipped)); fail=$((fail + failed + errors))
}
for dll in tests/*/bin/Debug/*.Tests.dll; do
  name=$(basename "$dll" .dll)
  if [ "$name" != MELDEMEX.Tests ]; then run "$dll"; continue; fi
  for method in $(awk '/^Public Class /{c=$3} /<Fact/{f=1; next} f && /Public Sub /{sub(/\(.*/, "", $3); print "MELDEMEX.Tests." c "." $3; f=0}' tests/MELDEMEX.Tests/*.vb); do
    # A window test that fails runs once more in a new process (its output stays above): only a second failure counts.
    for try in 1 2; do
      export TMPDIR=$(mktemp -d); before=$fail
      run "$dll" -method "$method"
      rm -rf "$TMPDIR"; unset TMPDIR
      [ $fail -eq $before ] && break
      [ $try -eq 1 ] && { echo "failed once, runs again: $method"; fail=$before; }
    done
  done
done
echo "$pass passed, $fail failed"
[ "$fail" -eq 0 ]
