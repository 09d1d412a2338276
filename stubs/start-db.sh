#!/usr/bin/env bash
# Starts the SQL Server stand-in: a PostgreSQL cluster of its own on 127.0.0.1, port 54329, run as
# user postgres, and (re)creates the database bpams with the stand-in's T-SQL functions and the
# library's schema. The settings of the tests and the example point DataSource and TCDataSource here.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
data=${BPAMS_PGDATA:-/tmp/bpams-stub-pg}
port=54329
bin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
as_pg() { if [ "$(id -u)" = 0 ]; then su postgres -s /bin/sh -c "$*"; else sh -c "$*"; fi; }
if [ ! -s "$data/PG_VERSION" ]; then
  mkdir -p "$data"
  [ "$(id -u)" = 0 ] && chown postgres "$data"
  as_pg "'$bin/initdb' -D '$data' -U postgres -A trust >/dev/null"
fi
if ! as_pg "'$bin/pg_ctl' -D '$data' status" >/dev/null 2>&1; then
  as_pg "'$bin/pg_ctl' -D '$data' -l '$data/server.log' -w -o \"-p $port -k /tmp -c listen_addresses=127.0.0.1\" start" >/dev/null
fi
export PGOPTIONS="-c client_min_messages=warning"
psql=("$bin/psql" -h 127.0.0.1 -p "$port" -U postgres -v ON_ERROR_STOP=1 -q)
"${psql[@]}" -d postgres -c "DROP DATABASE IF EXISTS bpams WITH (FORCE)" -c "CREATE DATABASE bpams"
"${psql[@]}" -d bpams -f "$here/tsql.sql" -f "$here/../src/schema.sql"
