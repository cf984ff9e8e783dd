#!/usr/bin/env bash
# Builds WebSuite and its tests, runs the tests under Mono with xunit's console runner, and prints
# 'N passed, N failed'. Usage: bash tests/run.sh [xunit.console options, e.g. -class StartTests]
set -uo pipefail
here=$(cd "$(dirname "$0")/.." && pwd)
dotnet build "$here/WebSuite/WebSuite.vbproj" -nologo -v q || exit 1
dotnet build "$here/tests/WebSuite.Tests.vbproj" -nologo -v q || exit 1
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
out=$(mktemp)
MONO_IOMAP=all mono "$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" \
    "$here/tests/bin/Debug/net48/WebSuite.Tests.dll" -noshadow -noappdomain -parallel none "$@" 2>&1 | tee "$out"
total=$(grep -oE "Total: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+")
failed=$(grep -oE "Failed: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+")
errors=$(grep -oE "Errors: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+")
skipped=$(grep -oE "Skipped: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+")
rm -f "$out"
total=${total:-0}; failed=${failed:-0}; errors=${errors:-0}; skipped=${skipped:-0}
passed=$(( total - failed - skipped ))
failed=$(( failed + errors ))
echo "$passed passed, $failed failed"
[ "$total" -gt 0 ] && [ "$failed" -eq 0 ]
