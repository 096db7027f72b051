#!/usr/bin/env bash
# Builds the patient messages page, runs it on this machine and runs its tests.
#   ./run.sh test   build, start PostgreSQL on a fresh database, run all tests, stop
# PostgreSQL listens on 127.0.0.1:5433, as src/Web.config and tests/App.config expect; its data,
# logs and pids live under /tmp/patient-messages, where the postgres user can reach them.
set -euo pipefail
cd "$(dirname "$0")"
STATE=/tmp/patient-messages
PGBIN=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
PSQL="psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -p 5433 -U postgres"

as_postgres() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

build() {
  dotnet build -nologo -v q src/App.vbproj
}

# start_db DIR: starts PostgreSQL on DIR; a new DIR gets the schema and the sample rows.
start_db() {
  mkdir -p "$STATE" && chmod 755 "$STATE"
  if [ ! -d "$1" ]; then
    mkdir -p "$1" && chown postgres "$1" 2>/dev/null || true
    as_postgres "$PGBIN/initdb" -D "$1" -A trust -U postgres >/dev/null
    as_postgres "$PGBIN/pg_ctl" -D "$1" -o "-p 5433 -k $1 -c listen_addresses=127.0.0.1" -l "$1/log" -w start >/dev/null
    $PSQL -c "CREATE DATABASE cas"
    $PSQL -d cas -f src/App_Data/schema.sql -f stubs/sample.sql
  else
    as_postgres "$PGBIN/pg_ctl" -D "$1" -o "-p 5433 -k $1 -c listen_addresses=127.0.0.1" -l "$1/log" -w start >/dev/null
  fi
}

stop() {
  for dir in "$STATE"/pgdata "$STATE"/pgtest; do
    [ -f "$dir/postmaster.pid" ] && as_postgres "$PGBIN/pg_ctl" -D "$dir" -m fast -w stop >/dev/null
  done
  true
}

case "${1:-}" in
  test)
    build
    stop
    rm -rf "$STATE/pgtest"
    trap stop EXIT
    start_db "$STATE/pgtest"
    dotnet test -nologo tests/Tests.vbproj
    ;;
  stop) stop ;;
  *) echo "usage: $0 test|stop" >&2; exit 2 ;;
esac
