#!/usr/bin/env bash
# Stand-in for the company's Oracle server: starts the local PostgreSQL cluster, makes the role and
# database mt0573 (as named in stubs/clsCommDB/INI/CommDB.xml) and, when the database is new or with
# --reset, loads the schema and sample data. (The tests load them again before each test.)
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
ver=$(ls /usr/lib/postgresql | sort -n | tail -n 1)
pg_lsclusters -h | grep -q "^$ver main" || pg_createcluster "$ver" main
# waits until the server takes connections: one still shutting down (the end of an earlier run) is started again
ready() { pg_isready -q -h /var/run/postgresql -p 5432; }
for _ in $(seq 60); do
    ready && break
    pg_ctlcluster "$ver" main start >/dev/null 2>&1 || sleep 1
done
ready || { tail -n 20 "/var/log/postgresql/postgresql-$ver-main.log" >&2; exit 1; }
as_pg() { runuser -u postgres -- psql -q -v ON_ERROR_STOP=1 "$@"; }
[ "$(as_pg -tAc "SELECT 1 FROM pg_roles WHERE rolname = 'mt0573'")" = 1 ] || as_pg -c "CREATE ROLE mt0573 LOGIN PASSWORD 'mt0573'"
if [ "$(as_pg -tAc "SELECT 1 FROM pg_database WHERE datname = 'mt0573'")" != 1 ]; then
    as_pg -c "CREATE DATABASE mt0573 OWNER mt0573"
    set -- --reset
fi
if [ "${1:-}" = --reset ]; then
    PGPASSWORD=mt0573 PGOPTIONS="-c client_min_messages=warning" psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U mt0573 -d mt0573 \
        -f "$here/schema.sql" -f "$here/sample.sql"
fi
