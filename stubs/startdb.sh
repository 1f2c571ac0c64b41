#!/usr/bin/env bash
# Stand-in for the ERP's SQL Server: starts PostgreSQL and (re)creates database $1 from
# src/schema.sql and stubs/sqlserver.sql, then loads any further .sql files given.
# The program reaches it through psqlODBC as user erp, password erp, on localhost:5432.
set -e
db=${1:-poupdtpor}; shift || true
here=$(cd "$(dirname "$0")/.." && pwd)
pg_ctlcluster 15 main start 2>/dev/null || true
until su postgres -c "pg_isready -q"; do sleep 1; done
su postgres -c "psql -q -v ON_ERROR_STOP=1" <<SQL
do \$\$ begin if not exists (select from pg_roles where rolname='erp') then create role erp login password 'erp'; end if; end \$\$;
drop database if exists $db;
create database $db owner erp;
alter database $db set standard_conforming_strings = off;
SQL
for f in "$here/src/schema.sql" "$here/stubs/sqlserver.sql" "$@"; do
  PGPASSWORD=erp psql -q -v ON_ERROR_STOP=1 -h localhost -U erp -d "$db" -f "$f"
done
