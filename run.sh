#!/usr/bin/env bash
# Builds the patient messages page, runs it on this machine and runs its tests.
#   ./run.sh start  build; start PostgreSQL (schema and sample rows on a first start), the page
#                   under fastcgi-mono-server4 and nginx on 127.0.0.1:8080; print the sign-in URL
#   ./run.sh stop   stop them
#   ./run.sh test   build, start all on a fresh database, run all tests, stop
# PostgreSQL listens on 127.0.0.1:5433, as src/Web.config and tests/App.config expect. Data, logs
# and pids live under /tmp/patient-messages, where the postgres user can reach them.
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
STATE=/tmp/patient-messages
PGBIN=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
PSQL="psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -p 5433 -U postgres"
SIGN_IN="http://127.0.0.1:8080/Login.aspx?ReturnUrl=%2fCommon%2fPatientMessages.aspx%3fPt_No%3dP0001"

as_postgres() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

build() {
  dotnet build -nologo -v q src/App.vbproj
  dotnet build -nologo -v q stubs/Login.vbproj
}

# start DIR: starts PostgreSQL on DIR (a new DIR gets the schema and the sample rows), then the web host.
start() {
  mkdir -p "$STATE/nginx/tmp" && chmod 755 "$STATE"
  local new=no
  if [ ! -d "$1" ]; then
    new=yes
    mkdir -p "$1" && chown postgres "$1" 2>/dev/null || true
    as_postgres "$PGBIN/initdb" -D "$1" -A trust -U postgres >/dev/null
  fi
  as_postgres "$PGBIN/pg_ctl" -D "$1" -o "-p 5433 -k $1 -c listen_addresses=127.0.0.1" -l "$1/log" -w start >/dev/null
  if [ $new = yes ]; then
    $PSQL -c "CREATE DATABASE cas"
    $PSQL -d cas -f src/App_Data/schema.sql -f stubs/sample.sql
  fi
  setsid fastcgi-mono-server4 --applications=/:"$ROOT/src" --socket=tcp:127.0.0.1:9001 \
    >"$STATE/fastcgi.log" 2>&1 </dev/null &
  echo $! >"$STATE/fastcgi.pid"
  cat >"$STATE/nginx/nginx.conf" <<CONF
pid $STATE/nginx/nginx.pid;
error_log $STATE/nginx/error.log;
events {}
http {
  include /etc/nginx/mime.types;
  access_log off;
  client_body_temp_path $STATE/nginx/tmp/body;
  fastcgi_temp_path $STATE/nginx/tmp/fastcgi;
  proxy_temp_path $STATE/nginx/tmp/proxy;
  uwsgi_temp_path $STATE/nginx/tmp/uwsgi;
  scgi_temp_path $STATE/nginx/tmp/scgi;
  server {
    listen 127.0.0.1:8080;
    root $ROOT/src;
    location /css/ {}
    location /img/ {}
    location /js/ { alias /usr/share/javascript/jquery/; }
    location / {
      fastcgi_pass 127.0.0.1:9001;
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
  nginx -p "$STATE/nginx" -c "$STATE/nginx/nginx.conf"
  # Wait until the application has loaded and answers.
  for _ in $(seq 60); do
    curl -sf -o /dev/null "http://127.0.0.1:8080/Login.aspx" && return 0
    sleep 1
  done
  echo "the page did not answer; see $STATE/fastcgi.log" >&2
  return 1
}

stop() {
  [ -f "$STATE/nginx/nginx.pid" ] && nginx -p "$STATE/nginx" -c "$STATE/nginx/nginx.conf" -s stop 2>/dev/null
  [ -f "$STATE/fastcgi.pid" ] && kill -- -"$(cat "$STATE/fastcgi.pid")" 2>/dev/null
  rm -f "$STATE/fastcgi.pid"
  for dir in "$STATE/pgdata" "$STATE/pgtest"; do
    [ -f "$dir/postmaster.pid" ] && as_postgres "$PGBIN/pg_ctl" -D "$dir" -m fast -w stop >/dev/null
  done
  true
}

case "${1:-}" in
  start)
    build
    stop
    start "$STATE/pgdata"
    echo "Sign in: $SIGN_IN"
    ;;
  stop) stop ;;
  test)
    build
    stop
    rm -rf "$STATE/pgtest"
    trap stop EXIT
    start "$STATE/pgtest"
    dotnet test -nologo tests/Tests.vbproj
    ;;
  *) echo "usage: $0 start|stop|test" >&2; exit 2 ;;
esac
