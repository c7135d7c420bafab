#!/bin/bash
# Starts the local PostgreSQL that stands in for the ERP's database, makes the role and the
# database of App.config's "Optima" connection string, and loads stubs/optima.sql when missing.
set -e
cd "$(dirname "$0")"
read -r wersja klaster _ < <(pg_lsclusters -h | head -1)
pg_ctlcluster "$wersja" "$klaster" start 2>/dev/null || pg_ctlcluster "$wersja" "$klaster" status >/dev/null
psql_pg() { su postgres -c "psql -qtAX $*"; }
[ "$(psql_pg "-c \"SELECT 1 FROM pg_roles WHERE rolname = 'optima'\"")" = 1 ] ||
    psql_pg "-c \"CREATE ROLE optima LOGIN PASSWORD 'optima'\""
[ "$(psql_pg "-c \"SELECT 1 FROM pg_database WHERE datname = 'optima'\"")" = 1 ] ||
    psql_pg "-c \"CREATE DATABASE optima OWNER optima\""
[ "$(psql_pg "-d optima -c \"SELECT 1 FROM pg_namespace WHERE nspname = 'cdn'\"")" = 1 ] ||
    PGPASSWORD=optima psql -q -h localhost -U optima -d optima -v ON_ERROR_STOP=1 -f optima.sql
