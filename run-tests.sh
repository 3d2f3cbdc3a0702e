#!/usr/bin/env bash
# Builds the service and its tests, starts PostgreSQL and the SQL Server stand-in, and runs the tests under Mono.
set -euo pipefail
cd "$(dirname "$0")"
stubs/SqlServer/start.sh fresh
dotnet build tests/CUBEUserImport.Tests -c Release -v q -nologo -clp:ErrorsOnly
export MONO_EVENTLOG_TYPE="local:$PWD/tests/eventlog" MONO_IOMAP=all
rm -rf tests/eventlog && mkdir -p tests/eventlog
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
set +e
mono "$runner" tests/CUBEUserImport.Tests/bin/Release/net48/CUBEUserImport.Tests.dll -noshadow | tee tests/last-run.log
status=${PIPESTATUS[0]}
set -e
# The plain closing line: "N passed, N failed".
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' tests/last-run.log | tail -1 |
    while read -r total errors failed skipped; do echo "tests: $((total - failed - skipped)) passed, $((failed + errors)) failed, $skipped skipped"; done
exit "$status"
