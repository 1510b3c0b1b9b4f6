#!/usr/bin/env bash
# A throwaway PostgreSQL 15 holding db/schema.sql and the sample court (tests/data/court.sql), for
# trying the program and for the tests. Installs nothing (needs Debian's postgresql-15 and psql).
#   bash db/sampledb.sh start [port]   start on 127.0.0.1:port (default 5432); data under /tmp
#   bash db/sampledb.sh stop [port]    stop it and remove its data
# The server runs as user postgres (when started by root) and listens on loopback only.
# Sample sign-in: user clerk, password clerk123 (made below). The program's Server settings
# (Technical > Other > Server Setting) must name 127.0.0.1, the port, and database pcjims.
set -eu
cmd=${1:-}
port=${2:-5432}
top=$(cd "$(dirname "$0")/.." && pwd)
bin=/usr/lib/postgresql/15/bin
dir=/tmp/pcjims-db-$port

as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }
sql() { as_pg psql -X -q -v ON_ERROR_STOP=1 -h "$dir" -p "$port" -U postgres "$@"; }

stop() {
    if [ -f "$dir/data/postmaster.pid" ]; then as_pg "$bin/pg_ctl" -D "$dir/data" -m fast -w stop >/dev/null; fi
    rm -rf "$dir"
}

case "$cmd" in
start)
    stop
    mkdir -p "$dir"
    [ "$(id -u)" = 0 ] && chown postgres: "$dir"
    as_pg "$bin/initdb" -D "$dir/data" -U postgres -E UTF8 --locale=C \
        --auth-local=trust --auth-host=scram-sha-256 >"$dir/initdb.log"
    as_pg "$bin/pg_ctl" -D "$dir/data" -l "$dir/server.log" -w \
        -o "-c listen_addresses=127.0.0.1 -p $port -c unix_socket_directories=$dir" start >/dev/null
    sql -d postgres -c "CREATE DATABASE pcjims"
    sql -d pcjims <"$top/db/schema.sql"
    sql -d pcjims <"$top/tests/data/court.sql"
    sql -d pcjims -c "CREATE ROLE clerk LOGIN PASSWORD 'clerk123' IN ROLE pcjims_user"
    echo "sample court database on 127.0.0.1:$port (database pcjims, user clerk / clerk123)"
    ;;
stop) stop ;;
*) echo "usage: $0 start|stop [port]" >&2; exit 2 ;;
esac
