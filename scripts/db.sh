#!/usr/bin/env bash
# Prepares PostgreSQL on this machine for H1201MT: starts the server, creates the role h1201mt and
# the databases h1201mt (program) and h1201mt_test (tests), and loads the schema and sample data
# into h1201mt. Run as root (or as a user that may `su postgres`). Safe to run again.
set -euo pipefail
cd "$(dirname "$0")/.."

pg_ctlcluster 15 main start 2>/dev/null || true
for i in $(seq 1 30); do pg_isready -q -h localhost && break; sleep 1; done

as_pg() { su postgres -c "$1"; }
as_pg "psql -tAc \"select 1 from pg_roles where rolname='h1201mt'\"" | grep -q 1 \
  || as_pg "psql -qc \"create role h1201mt login password 'h1201mt'\""
for db in h1201mt h1201mt_test; do
  as_pg "psql -tAc \"select 1 from pg_database where datname='$db'\"" | grep -q 1 \
    || as_pg "createdb -O h1201mt $db"
done

export PGPASSWORD=h1201mt
psql -q -h localhost -U h1201mt -d h1201mt -v ON_ERROR_STOP=1 -f src/SQL/schema.sql -f src/SQL/sample.sql
