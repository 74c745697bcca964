#!/usr/bin/env bash
# Builds and runs the tests under Mono; ends with "N passed, N failed". Run stubs/setup.sh first.
set -uo pipefail
cd "$(dirname "$0")/.."
export LANG=pt_BR.UTF-8 TZ=America/Sao_Paulo MONO_IOMAP=all
out=$(mktemp)
dotnet build -v q -nologo tests/VeldaTiaNet.Tests/VeldaTiaNet.Tests.vbproj || exit 1
mono "$(dotnet nuget locals global-packages -l | sed "s/^global-packages: //")/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" \
  tests/VeldaTiaNet.Tests/bin/Debug/net48/VeldaTiaNet.Tests.dll -noshadow -parallel none -verbose "$@" > "$out" 2>&1 &
pid=$!
tail -n +1 --pid=$pid -f "$out" | grep -v "\[STARTING\]\|\[FINISHED\]" &
# Mono now and then hangs unloading the tests' AppDomain after the last test: then the per-test lines are the result.
until grep -q "^  Finished: " "$out" || ! kill -0 $pid 2>/dev/null; do sleep 1; done
for i in $(seq 60); do kill -0 $pid 2>/dev/null || break; sleep 1; done
kill -9 $pid 2>/dev/null; wait $pid 2>/dev/null; sleep 1
total=$(grep -oP 'Total: \K\d+' "$out" | tail -1); failed=$(grep -oP 'Failed: \K\d+' "$out" | tail -1)
errors=$(grep -oP 'Errors: \K\d+' "$out" | tail -1); skipped=$(grep -oP 'Skipped: \K\d+' "$out" | tail -1)
total=${total:-$(grep -c "\[FINISHED\]" "$out")}; failed=${failed:-$(grep -c "\[FAIL\]" "$out")}
echo "$(( total - failed - ${skipped:-0} )) passed, $(( failed + ${errors:-0} )) failed"
[ "$total" -gt 0 ] && [ "$(( failed + ${errors:-0} ))" -eq 0 ]
