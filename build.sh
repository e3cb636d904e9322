#!/bin/bash
# Builds both programs with the stand-ins in stubs/, then runs the tests of both under Xvfb.
set -uo pipefail
cd "$(dirname "$0")"
gcc -shared -fPIC -O2 -Wall -o stubs/kernel32/libkernel32.so stubs/kernel32/movefileex.c || exit 1
passed=0
failed=0
for tests in 001_RalnotecSetup/tests/RalnotecSetup.Tests 002_terraincfg/tests/terraincfg.Tests; do
    dotnet build -nologo -v q "$tests.vbproj" || exit 1
    log=$(mktemp)
    (cd "$(dirname "$tests")/bin/Debug" && xvfb-run -a ../../../../stubs/win-env mono xunit.console.exe "$(basename "$tests").dll" -noappdomain -parallel none -noshadow) 2>&1 | tee "$log"
    summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*' "$log")
    rm -f "$log"
    [ -n "$summary" ] || { echo "no test summary from $tests"; exit 1; }
    set -- $(echo "$summary" | tr -dc '0-9 ')
    passed=$((passed + $1 - $2 - $3))
    failed=$((failed + $2 + $3))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
