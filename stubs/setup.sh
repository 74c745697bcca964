#!/usr/bin/env bash
# Sets up this machine for the program, its tests and tries: packages, the PostgreSQL database
# that stands in for the SQL Server one, the data files under Caminho, and the stand-ins.
# Idempotent; run as root. VELDATIA_DB and VELDATIA_CAMINHO choose another database or folder.
set -euo pipefail
cd "$(dirname "$0")/.."
DB=${VELDATIA_DB:-veldatia}
CAMINHO=${VELDATIA_CAMINHO:-/var/lib/veldatia/caminho}

# --- packages ---
if ! command -v mono >/dev/null || ! command -v pg_ctlcluster >/dev/null || ! command -v nginx >/dev/null || ! command -v pdftotext >/dev/null; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete ca-certificates-mono postgresql nginx openssl poppler-utils >/dev/null
fi

# --- database ---
pg_ctlcluster "$(ls /usr/lib/postgresql | sort -n | tail -1)" main start 2>/dev/null || true
until su postgres -c "psql -qAtc 'SELECT 1'" >/dev/null 2>&1; do sleep 1; done
su postgres -c "psql -qc \"DO \\\$\\\$ BEGIN CREATE ROLE veldatia LOGIN SUPERUSER PASSWORD 'veldatia'; EXCEPTION WHEN duplicate_object THEN NULL; END \\\$\\\$\""
su postgres -c "dropdb --if-exists $DB && createdb -O veldatia $DB"
PGPASSWORD=veldatia psql -q -h localhost -U veldatia -d "$DB" -v ON_ERROR_STOP=1 -f db/schema.sql

# --- data files under Caminho ---
mkdir -p "$CAMINHO"
if [ -d src/Caminho ]; then cp -r src/Caminho/. "$CAMINHO/"; fi
