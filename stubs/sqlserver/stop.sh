#!/bin/bash
# Stops the PostgreSQL cluster that start.sh DATADIR started (the SQL Server stand-in of Séquoia).
DATA=$(cd "${1:?usage: stop.sh DATADIR}" && pwd) || exit 1
if [ "$(id -u)" = 0 ]; then AS_PG="runuser -u postgres --"; else AS_PG=""; fi
$AS_PG /usr/lib/postgresql/15/bin/pg_ctl -D "$DATA" -m fast -w stop
