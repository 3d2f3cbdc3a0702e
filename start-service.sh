#!/usr/bin/env bash
# Starts PostgreSQL with the schema and the SQL Server stand-in, builds the service and runs it under
# mono-service. The event log is written as files under eventlog/; `./start-service.sh stop` stops it.
# The data found is kept; `./start-service.sh fresh` loads sql/ anew first.
set -euo pipefail
cd "$(dirname "$0")"
lock="$PWD/service.lock"
if [ "${1:-}" = stop ]; then
    kill "$(cat "$lock")" && echo "service stopped"
    exit 0
fi
stubs/SqlServer/start.sh "$@"
dotnet build src -c Release -v q -nologo -clp:ErrorsOnly
mkdir -p eventlog
export MONO_EVENTLOG_TYPE="local:$PWD/eventlog" MONO_IOMAP=all
mono-service -l:"$lock" -d:"$PWD/src/bin/Release/net48" -m:CUBEUserImport "$PWD/src/bin/Release/net48/CUBEUserImport.exe"
sleep 2
echo "service started (pid $(cat "$lock")); event log under $PWD/eventlog"
