#!/usr/bin/env bash
# Starts PostgreSQL, creates the role and the database when missing, and loads the schema. Idempotent.
set -e
here=$(cd "$(dirname "$0")" && pwd)
pg_ctlcluster 15 main start >/dev/null 2>&1 || true
until su postgres -c "pg_isready -q"; do sleep 1; done
su postgres -c "psql -tAc \"SELECT 1 FROM pg_roles WHERE rolname='selrafen'\"" | grep -q 1 ||
  su postgres -c "psql -qc \"CREATE ROLE selrafen LOGIN PASSWORD 'selrafen'\""
su postgres -c "psql -tAc \"SELECT 1 FROM pg_database WHERE datname='selrafen'\"" | grep -q 1 ||
  su postgres -c "psql -qc 'CREATE DATABASE selrafen OWNER selrafen'"
PGOPTIONS="--client-min-messages=warning" PGPASSWORD=selrafen psql -q -h localhost -U selrafen -d selrafen -v ON_ERROR_STOP=1 -f "$here/schema.sql"
