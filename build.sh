#!/usr/bin/env bash
# Builds the program, the Listview library and its example with the stand-ins, then runs all the
# tests under Mono and Xvfb; ends with one line "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
gcc -shared -fPIC -o stubs/libcoredll.so stubs/coredll.c || exit 1
for project in 001_Dbasic/tests/KeigaiTests.csproj 002_talleVextalleVex/tests/ListviewTests.vbproj \
    002_talleVextalleVex/example/ListviewExample.vbproj; do
  dotnet build -nologo -v q "$project" || exit 1
done
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
log=$(mktemp)
status=0
for tests in 001_Dbasic/tests/bin/Debug/net48/KeigaiTests.dll 002_talleVextalleVex/tests/bin/Debug/net48/ListviewTests.dll; do
  MONO_IOMAP=all timeout 900 xvfb-run -a mono "$runner" "$tests" -noshadow -parallel none 2>&1 | tee -a "$log" || status=1
done
# The runner's summary lines: "Total: 18, Errors: 0, Failed: 0, Skipped: 0, ..."
grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' "$log" | tr -dc '0-9,\n' |
  awk -F, '{ total += $1; failed += $2 + $3; skipped += $4 }
    END { print total - failed - skipped " passed, " failed " failed, " skipped " skipped" }'
[ "$(grep -c 'Total:' "$log")" -eq 2 ] || status=1
rm -f "$log"
exit $status
