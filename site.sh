#!/bin/bash
# ./site.sh start | stop | test
#   start: installs what is missing, builds, starts PostgreSQL (creating the database from
#          src/App_Data/schema.sql when it does not exist) and serves the site (site.conf).
#   stop:  stops the site, the test site and PostgreSQL.
#   test:  builds, starts PostgreSQL, serves a copy of the site over a fresh test database and
#          runs the tests in tests/.
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
. ./site.conf
RUN=$ROOT/run
CONN=$(sed -n 's/.*name="DefaultConnection" connectionString="\([^"]*\)".*/\1/p' src/Web.config)
PGPORT=$(echo "$CONN" | sed -n 's/.*Port=\([0-9]*\).*/\1/p')
DBNAME=$(echo "$CONN" | sed -n 's/.*Database=\([^;]*\).*/\1/p')
# PostgreSQL's files live where the user postgres can reach them whatever the checkout's path.
PGDIR=$RUN/pg; [ "$(id -u)" = 0 ] && PGDIR=$(getent passwd postgres | cut -d: -f6)/docreg-$PGPORT

as_postgres() { if [ "$(id -u)" = 0 ]; then su postgres -s /bin/sh -c "$1"; else sh -c "$1"; fi; }
psql_db() { psql -h "$SITE_ADDRESS" -p "$PGPORT" -U postgres -v ON_ERROR_STOP=1 -q "$@"; }

install() {
  command -v mono >/dev/null && command -v fastcgi-mono-server4 >/dev/null && command -v nginx >/dev/null && command -v curl >/dev/null && return
  SUDO=; [ "$(id -u)" = 0 ] || SUDO=sudo
  $SUDO apt-get update -q
  DEBIAN_FRONTEND=noninteractive $SUDO apt-get install -y -q mono-devel mono-fastcgi-server4 nginx-light curl
}

build() { dotnet build src/App.vbproj -nologo -v q; }

start_db() {
  if [ ! -f "$PGDIR/data/PG_VERSION" ]; then
    mkdir -p "$PGDIR" && chown postgres "$PGDIR" 2>/dev/null || true
    as_postgres "initdb -D '$PGDIR/data' -U postgres --auth=trust -E UTF8 --locale=C >/dev/null"
  fi
  if ! as_postgres "pg_ctl -D '$PGDIR/data' status" >/dev/null 2>&1; then
    as_postgres "pg_ctl -D '$PGDIR/data' -l '$PGDIR/postgres.log' -w -o \"-p $PGPORT -k /tmp -c listen_addresses=$SITE_ADDRESS\" start" >/dev/null
  fi
}

# create_db NAME [fresh]: makes the database from the schema file when it does not exist.
create_db() {
  [ "${2:-}" = fresh ] && psql_db -d postgres -c "DROP DATABASE IF EXISTS $1"
  if [ -z "$(psql_db -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = '$1'")" ]; then
    psql_db -d postgres -c "CREATE DATABASE $1"
    psql_db -d "$1" -f src/App_Data/schema.sql
  fi
}

# serve NAME APPDIR PORT FASTCGI_PORT: fastcgi-mono-server4 behind nginx, both in the background.
serve() {
  local name=$1 app=$2 port=$3 fport=$4 dir=$RUN/$1
  stop_site "$name"
  mkdir -p "$dir/tmp"
  nohup fastcgi-mono-server4 /applications=/:"$app"/ /socket=tcp:"$SITE_ADDRESS":"$fport" >"$dir/mono.log" 2>&1 &
  echo $! >"$dir/mono.pid"
  cat >"$dir/nginx.conf" <<CONF
pid $dir/nginx.pid;
error_log $dir/nginx-error.log;
events {}
http {
    access_log off;
    client_body_temp_path $dir/tmp/body;
    fastcgi_temp_path $dir/tmp/fastcgi;
    proxy_temp_path $dir/tmp/proxy;
    server {
        listen $SITE_ADDRESS:$port;
        root $app;
        location = / { return 302 /Default.aspx; }
        location / {
            fastcgi_pass $SITE_ADDRESS:$fport;
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
        }
    }
}
CONF
  nginx -c "$dir/nginx.conf" -p "$dir"
  for _ in $(seq 120); do
    curl -sf -o /dev/null -m 60 "http://$SITE_ADDRESS:$port/About.aspx" && return 0
    sleep 1
  done
  echo "the site did not answer on $SITE_ADDRESS:$port; see $dir/mono.log" >&2
  return 1
}

stop_site() {
  local dir=$RUN/$1
  [ -f "$dir/nginx.pid" ] && kill "$(cat "$dir/nginx.pid")" 2>/dev/null || true
  [ -f "$dir/mono.pid" ] && kill "$(cat "$dir/mono.pid")" 2>/dev/null || true
  rm -f "$dir/nginx.pid" "$dir/mono.pid"
}

case "${1:-}" in
  start)
    install; build; start_db; create_db "$DBNAME"
    serve site "$ROOT/src" "$SITE_PORT" "$FASTCGI_PORT"
    echo "The site is at http://$SITE_ADDRESS:$SITE_PORT/ ; ./site.sh stop stops it."
    ;;
  stop)
    stop_site site; stop_site testsite
    [ -f "$PGDIR/data/PG_VERSION" ] && as_postgres "pg_ctl -D '$PGDIR/data' -m fast stop" >/dev/null 2>&1 || true
    ;;
  test)
    install; build; start_db; create_db "${DBNAME}_test" fresh
    rm -rf "$RUN/testapp" && mkdir -p "$RUN/testapp"
    (cd src && cp -r --parents $(find . -path ./obj -prune -o -type f -print) "$RUN/testapp/")
    sed -i "s/Database=$DBNAME;/Database=${DBNAME}_test;/" "$RUN/testapp/Web.config"
    trap 'stop_site testsite' EXIT
    serve testsite "$RUN/testapp" "$TEST_SITE_PORT" "$TEST_FASTCGI_PORT"
    SITE_URL="http://$SITE_ADDRESS:$TEST_SITE_PORT/" TEST_DB="${CONN/Database=$DBNAME;/Database=${DBNAME}_test;}" \
      dotnet test tests/Tests.vbproj -nologo
    ;;
  *) echo "usage: $0 start | stop | test" >&2; exit 2 ;;
esac
