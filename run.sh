#!/bin/bash
# bash run.sh start: installs what is missing, builds, starts PostgreSQL and the web host, and leaves them running.
# bash run.sh test: the same, then runs the tests and stops what it started.
# bash run.sh stop: stops the web host.
set -e
cd "$(dirname "$0")"
export APP_DIR=$PWD/src RUN_DIR=$PWD/.run MONO_PORT=9100 MONO_IOMAP=all
PACKAGES="mono-complete apache2 libapache2-mod-mono mono-apache-server4 postgresql curl"
PG="pg_ctlcluster $(ls /etc/postgresql 2>/dev/null | head -1) main"

stop() {
    for f in "$RUN_DIR"/*.pid; do
        [ -f "$f" ] || continue
        pid=$(cat "$f"); kill "$pid" 2>/dev/null || true
        while kill -0 "$pid" 2>/dev/null; do sleep 0.2; done
        rm -f "$f"
    done
}
[ "$1" = stop ] && { stop; exit 0; }

if ! dpkg -s $PACKAGES >/dev/null 2>&1; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y $PACKAGES
    PG="pg_ctlcluster $(ls /etc/postgresql | head -1) main"
fi
dotnet build src/App.vbproj

$PG status >/dev/null 2>&1 || { $PG start; STARTED_PG=1; }
psql_admin() { runuser -u postgres -- psql -qtAc "$1"; }
[ "$(psql_admin "SELECT 1 FROM pg_roles WHERE rolname = 'security'")" = 1 ] || psql_admin "CREATE ROLE security LOGIN PASSWORD 'security'"
[ "$(psql_admin "SELECT 1 FROM pg_database WHERE datname = 'security'")" = 1 ] || psql_admin "CREATE DATABASE security OWNER security"
for f in schema sample; do PGPASSWORD=security psql -q -h 127.0.0.1 -U security -d security -f src/App_Data/$f.sql; done

stop
mkdir -p "$RUN_DIR"
mod-mono-server4 --port $MONO_PORT --address 127.0.0.1 --applications "/:$APP_DIR" --nonstop > "$RUN_DIR/mono.log" 2>&1 &
echo $! > "$RUN_DIR/mono.pid"
apache2 -f "$PWD/apache.conf"
# The first request compiles the pages, which takes a while.
for i in $(seq 120); do curl -sf -o /dev/null http://127.0.0.1:8080/signin.axd && break; sleep 1; done
curl -sf -o /dev/null http://127.0.0.1:8080/signin.axd

if [ "$1" = test ]; then
    trap 'stop; [ -n "$STARTED_PG" ] && $PG stop' EXIT
    dotnet test tests
else
    echo "Serving http://127.0.0.1:8080/addpermissions.aspx"
fi
