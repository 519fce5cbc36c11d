#!/usr/bin/env bash
# Builds both programs and their tests, runs the tests under Mono and ends with "N passed, N failed".
set -u
cd "$(dirname "$0")"
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
tests="002_GSMGPI/tests/bin/Debug/net48/GSMGPI.Tests.dll 001_VALTAREN/tests/bin/Debug/net48/VALTAREN.Tests.dll"
for project in 002_GSMGPI/tests/GSMGPI.Tests.csproj 001_VALTAREN/tests/VALTAREN.Tests.vbproj; do
    dotnet build "$project" -nologo -v q || { echo "0 passed, 1 failed"; exit 1; }
done
passed=0
failed=0
# The tests write the registry: Mono keeps it under HOME, so they get a HOME of their own.
for dll in $tests; do
    out=$(HOME=$(mktemp -d) MONO_IOMAP=all mono "$runner" "$dll" -parallel none 2>&1)
    echo "$out"
    summary=$(echo "$out" | grep -oE "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+" | tail -1)
    if [ -z "$summary" ]; then
        failed=$((failed + 1))
        continue
    fi
    read -r total errors fails <<<"$(echo "$summary" | grep -oE "[0-9]+" | tr '\n' ' ')"
    passed=$((passed + total - fails))
    failed=$((failed + errors + fails))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
