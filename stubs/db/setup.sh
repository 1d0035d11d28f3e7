#!/usr/bin/env bash
# Stand-in for the company's Oracle server: starts the local PostgreSQL cluster, makes the role and
# database mt0573 (as named in stubs/clsCommDB/INI/CommDB.xml) and, when the database is new or with
# --reset, loads the schema and sample data. (The tests load them again before each test.)
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
ver=$(ls /usr/lib/postgresql | sort -n | tail -n 1)
pg_lsclusters -h | grep -q "^$ver main" || pg_createcluster "$ver" main
pg_ctlcluster "$ver" main status >/dev/null 2>&1 || pg_ctlcluster "$ver" main start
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
