#!/usr/bin/env bash
# Starts the SQL Server stand-in for this service's tests and runs: PostgreSQL (Debian's cluster,
# started with pg_ctlcluster; run as root), the login role and database "cube", the schemas "cube"
# and "rightfax" loaded from sql/*.sql where they are not there yet (made anew with the argument
# "fresh"), then the TDS stand-in on 127.0.0.1:1433 in the background.
# Idempotent: a stand-in this script started before is stopped first.
# Settings (environment): SQLSERVER_STANDIN_PORT (1433), SQLSERVER_STANDIN_RUN (folder for the log and
# pid file, /tmp/sqlserver-standin), SQLSERVER_STANDIN_DB (the PostgreSQL database, cube), SQL_DIR (the
# sql/ folder to load, <repo>/sql). Another port, run folder and database give a second, separate set-up.
set -euo pipefail

here=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
repo=$(cd "$here/../.." && pwd)
sql_dir=${SQL_DIR:-$repo/sql}
port=${SQLSERVER_STANDIN_PORT:-1433}
run=${SQLSERVER_STANDIN_RUN:-/tmp/sqlserver-standin}
db=${SQLSERVER_STANDIN_DB:-cube}
mkdir -p "$run"

# PostgreSQL: the first Debian cluster (the postgresql package creates one), started if down.
if [ -z "$(pg_lsclusters -h)" ]; then
    pg_createcluster "$(ls /usr/lib/postgresql | sort -V | tail -n 1)" main
fi
read -r pg_version pg_cluster pg_port pg_status _ < <(pg_lsclusters -h | head -n 1)
if [ "$pg_status" != "online" ]; then
    # A machine started from a snapshot may keep the socket lock of a server that no longer runs, naming
    # a pid that another process now holds; PostgreSQL then refuses to start. Nothing answers: it is stale.
    # A server that does answer there is used as it is.
    ready=0; pg_isready -q -h /var/run/postgresql -p "$pg_port" || ready=$?
    if [ "$ready" = 2 ]; then
        rm -f "/var/run/postgresql/.s.PGSQL.$pg_port" "/var/run/postgresql/.s.PGSQL.$pg_port.lock"
    fi
    [ "$ready" = 0 ] || pg_ctlcluster "$pg_version" "$pg_cluster" start
fi
as_postgres() { runuser -u postgres -- psql -p "$pg_port" -v ON_ERROR_STOP=1 -qtA "$@"; }
for _ in $(seq 1 30); do as_postgres -c 'SELECT 1' >/dev/null 2>&1 && break; sleep 1; done

if [ "$(as_postgres -c "SELECT 1 FROM pg_roles WHERE rolname = 'cube'")" != "1" ]; then
    as_postgres -c "CREATE ROLE cube LOGIN SUPERUSER PASSWORD 'cube'"
fi
if [ "$(as_postgres -c "SELECT 1 FROM pg_database WHERE datname = '$db'")" != "1" ]; then
    as_postgres -c "CREATE DATABASE \"$db\" OWNER cube"
fi

# A stand-in started here before goes first: its sessions may hold locks on the schemas.
old=$(cat "$run/pid" 2>/dev/null || true)
if [ -n "$old" ] && grep -qs SqlServerStandIn "/proc/$old/cmdline"; then
    kill "$old"
    while kill -0 "$old" 2>/dev/null; do sleep 0.2; done
fi

export PGHOST=127.0.0.1 PGPORT=$pg_port PGUSER=cube PGPASSWORD=cube PGDATABASE=$db
load() { # load FILE SEARCH_PATH (none: the file sets its own)
    [ -f "$1" ] || return 0
    echo "start.sh: loading $1"
    PGOPTIONS="-c client_min_messages=warning${2:+ -c search_path=$2}" psql -X -q -v ON_ERROR_STOP=1 -o /dev/null -f "$1" </dev/null
}
if [ "${1:-}" = fresh ] || [ "$(psql -X -qtA -c "SELECT count(*) FROM pg_namespace WHERE nspname IN ('cube', 'rightfax')" </dev/null)" != 2 ]; then
    PGOPTIONS="-c client_min_messages=warning" psql -X -q -v ON_ERROR_STOP=1 -c 'DROP SCHEMA IF EXISTS cube CASCADE; DROP SCHEMA IF EXISTS rightfax CASCADE; CREATE SCHEMA cube; CREATE SCHEMA rightfax;' </dev/null
    load "$sql_dir/cube.sql" cube
    load "$sql_dir/aspnet.sql" cube
    load "$sql_dir/rightfax.sql" rightfax
    load "$sql_dir/seed.sql" ""
fi

# The stand-in: built when a source is newer than the build, then started in the background.
dll=$here/bin/Release/net10.0/SqlServerStandIn.dll
if [ ! -f "$dll" ] || [ -n "$(find "$here" -maxdepth 1 \( -name '*.vb' -o -name '*.vbproj' \) -newer "$dll")" ]; then
    dotnet build "$here/SqlServer.vbproj" -c Release -nologo -v q </dev/null
fi
if (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
    echo "start.sh: port $port is already taken by another program" >&2; exit 1
fi
SQLSERVER_STANDIN_PORT=$port \
SQLSERVER_STANDIN_PG="Host=127.0.0.1;Port=$pg_port;Database=$db;Username=cube;Password=cube" \
    setsid nohup dotnet "$dll" >"$run/sqlserver.log" 2>&1 </dev/null &
echo $! >"$run/pid"
for _ in $(seq 1 60); do
    if (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
        echo "start.sh: SQL Server stand-in on 127.0.0.1:$port (pid $(cat "$run/pid")), log: $run/sqlserver.log"
        exit 0
    fi
    kill -0 "$(cat "$run/pid")" 2>/dev/null || break
    sleep 0.5
done
echo "start.sh: the stand-in did not start; its log ($run/sqlserver.log):" >&2
cat "$run/sqlserver.log" >&2
exit 1
