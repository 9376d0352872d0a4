#!/bin/bash
# Stand-in for SQL Server, written for Séquoia: a private PostgreSQL 15 cluster on 127.0.0.1:54329.
#
#   start.sh DATADIR [--reset [BASE]]
#
# Creates the cluster under DATADIR when it is missing (trust authentication, TCP on 127.0.0.1 only),
# starts it unless it (or another cluster on that port) already runs, then creates the databases SQPX_DEMO (the program's) and SQPX_TEST
# (the tests') when missing: each is owned by the role "sequoia" (the role PolyData uses for an
# integrated-security connection, so user_name() says 'dbo' there) and gets compat.sql (the T-SQL
# compatibility objects) and then every db/*.sql of the repository, in file-name order.
# --reset drops both databases (or only BASE) first, so that the schema is loaded anew.
# Run as root, the server runs as the OS user postgres (DATADIR is given to it). stop.sh DATADIR stops it.
set -e
DATA=${1:?usage: start.sh DATADIR [--reset [BASE]]}
BIN=/usr/lib/postgresql/15/bin
PORT=54329
HERE=$(cd "$(dirname "$0")" && pwd)
DB_DIR=$(cd "$HERE/../../db" && pwd)
mkdir -p "$DATA"
DATA=$(cd "$DATA" && pwd)
if [ "$(id -u)" = 0 ]; then
    chown postgres: "$DATA"
    AS_PG="runuser -u postgres --"
else
    AS_PG=""
fi
chmod 700 "$DATA"

if [ ! -f "$DATA/PG_VERSION" ]; then
    $AS_PG "$BIN/initdb" -D "$DATA" -U postgres --auth=trust -E UTF8 --locale=C.UTF-8 >/dev/null
    cat >> "$DATA/postgresql.conf" <<CONF
listen_addresses = '127.0.0.1'
port = $PORT
unix_socket_directories = ''
CONF
fi
if $AS_PG "$BIN/pg_ctl" -D "$DATA" status >/dev/null 2>&1; then
    :
elif "$BIN/pg_isready" -q -h 127.0.0.1 -p $PORT; then
    echo "start.sh: a server already answers on port $PORT (another DATADIR); using it" >&2
else
    $AS_PG "$BIN/pg_ctl" -D "$DATA" -l "$DATA/server.log" -w start >/dev/null
fi

PSQL="psql -X -q -h 127.0.0.1 -p $PORT -v ON_ERROR_STOP=1"
$PSQL -U postgres -d postgres -tAc "SELECT 1 FROM pg_roles WHERE rolname = 'sequoia'" | grep -q 1 ||
    $PSQL -U postgres -d postgres -c "CREATE ROLE sequoia LOGIN CREATEROLE"
load() {
    $PSQL -U sequoia -d "$1" -f "$HERE/compat.sql" || return 1
    for F in "$DB_DIR"/*.sql; do
        if [ -f "$F" ]; then $PSQL -U sequoia -d "$1" -f "$F" || return 1; fi
    done
}
for DB in SQPX_DEMO SQPX_TEST; do
    if [ "${2:-}" = "--reset" ] && [ -z "${3:-}" -o "${3:-}" = "$DB" ]; then
        $PSQL -U postgres -d postgres -c "DROP DATABASE IF EXISTS \"$DB\" WITH (FORCE)"
    fi
    if ! $PSQL -U postgres -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = '$DB'" | grep -q 1; then
        $PSQL -U postgres -d postgres -c "CREATE DATABASE \"$DB\" OWNER sequoia"
        if ! load "$DB"; then
            $PSQL -U postgres -d postgres -c "DROP DATABASE \"$DB\""
            echo "start.sh: loading the schema into $DB failed" >&2
            exit 1
        fi
    fi
done
