#!/usr/bin/env bash
# Starts the RMS database stand-in: Debian's local PostgreSQL cluster, role rms (password rms), database
# rms on 127.0.0.1:5432, loaded with schema.sql and seed.sql (which first drop the stand-in's tables,
# so every run starts from the seed). Safe to run again.
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"

as_postgres() {
  if [ "$(id -un)" = postgres ]; then "$@"; else runuser -u postgres -- "$@"; fi
}

read -r version cluster status <<<"$(pg_lsclusters --no-header | awk 'NR==1 {print $1, $2, $4}')"
if [ -z "${version:-}" ]; then
  echo "no PostgreSQL cluster found (install Debian's postgresql)" >&2
  exit 1
fi
if [ "$status" != online ]; then
  pg_ctlcluster "$version" "$cluster" start
fi

for _ in $(seq 1 30); do
  as_postgres psql -qAtc 'SELECT 1' >/dev/null 2>&1 && break
  sleep 1
done

as_postgres psql -v ON_ERROR_STOP=1 -qAt <<'SQL'
DO $$
BEGIN
  IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = 'rms') THEN
    CREATE ROLE rms LOGIN CREATEDB PASSWORD 'rms';
  END IF;
END
$$;
SQL
if [ "$(as_postgres psql -qAtc "SELECT 1 FROM pg_database WHERE datname = 'rms'")" != 1 ]; then
  as_postgres createdb -O rms rms
fi

export PGPASSWORD=rms PGOPTIONS="-c client_min_messages=warning"
psql -h 127.0.0.1 -p 5432 -U rms -d rms -v ON_ERROR_STOP=1 -q -f "$here/schema.sql" -f "$here/seed.sql" >/dev/null
echo "RMS database stand-in ready: rms@127.0.0.1:5432/rms"
