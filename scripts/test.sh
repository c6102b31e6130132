#!/usr/bin/env bash
# Installs what it lacks, starts PostgreSQL, makes a fresh test database, builds and runs the
# tests; exits non-zero when a test fails or none ran.
source "$(dirname "$0")/common.sh"
create_db galmelio_test
dotnet build MfaGUILibrary.slnx -c Release -nologo -v q
runner="$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
log=$(mktemp)
status=0
run_gui mono "$runner" tests/bin/Release/net48/MfaGUILibrary.Tests.dll -parallel none | tee "$log" || status=$?
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*' "$log" | tail -1)
rm -f "$log"
read -r total errors failed <<<"$(tr -dc '0-9 ' <<<"${summary//,/ }")"
echo "tests: $((${total:-0} - ${failed:-0} - ${errors:-0})) passed, $((${failed:-0} + ${errors:-0})) failed"
[ "$status" -eq 0 ] && [ "${total:-0}" -gt 0 ]
