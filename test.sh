#!/usr/bin/env bash
# Builds all four parts and runs every test under Mono; its last line reads "N passed, N failed".
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
BUILD="Terrain5/src/Terrain5.csproj Terrain14/tests/Libraries.Tests.vbproj Rennodex/tests/Rennodex.Tests.vbproj"
TESTS="Terrain14/tests/bin/Debug/net48/Libraries.Tests.dll Rennodex/tests/bin/Debug/net48/Rennodex.Tests.dll"
for p in $BUILD; do
  dotnet build "$p" -nologo -v:q -clp:NoSummary || { echo "build failed: $p"; echo "0 passed, 1 failed"; exit 1; }
done
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
passed=0; failed=0
for t in $TESTS; do
  out=$(xvfb-run -a mono "$runner" "$t" -noappdomain -noshadow -parallel none 2>&1); echo "$out"
  line=$(echo "$out" | grep -E "Total: [0-9]+" | tail -n 1)
  if [ -z "$line" ]; then failed=$((failed + 1)); continue; fi
  total=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/')
  bad=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3/')
  set -- $bad
  passed=$((passed + total - $1 - $2 - $3)); failed=$((failed + $1 + $2))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
