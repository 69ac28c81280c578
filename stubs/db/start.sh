#!/usr/bin/env bash
# Stand-in for the host's database: starts Debian's PostgreSQL on 127.0.0.1 (port $PGPORT, default
# 55432, data in $PGDATA), loads schema.sql and data.sql into the database solo1 (user postgres, no
# password), lays the sample documents folder out in $SOLO1_DOCUMENTI (default /tmp/solo1/documenti)
# and, when the host's application folder /tmp/solo1/applicazione has no plug-in settings yet, puts
# the sample ones there (MUTA stand-in on 127.0.0.1:8085, an office for Milano).
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
port=${PGPORT:-55432}
data=${PGDATA:-/tmp/solo1-pg}
docs=${SOLO1_DOCUMENTI:-/tmp/solo1/documenti}
bin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

if [ ! -f "$data/PG_VERSION" ]; then
  mkdir -p "$data"
  [ "$(id -u)" = 0 ] && chown postgres "$data"
  as_pg "$bin/initdb" -D "$data" -A trust -U postgres >/dev/null
fi
if ! as_pg "$bin/pg_ctl" -D "$data" status >/dev/null 2>&1; then
  as_pg "$bin/pg_ctl" -D "$data" -l "$data/server.log" -w -o "-h 127.0.0.1 -p $port -k /tmp" start >/dev/null
fi
psql="env PGOPTIONS=-cclient_min_messages=warning psql -h 127.0.0.1 -p $port -U postgres -v ON_ERROR_STOP=1 -q"
$psql -d postgres -tAc "select 1 from pg_database where datname = 'solo1'" | grep -q 1 || $psql -d postgres -c "create database solo1"
$psql -d solo1 -f "$here/schema.sql" -f "$here/data.sql"

rm -rf "$docs"
mkdir -p "$docs"
cp -r "$here/documenti/." "$docs/"
mkdir -p /tmp/solo1/applicazione
cp -n "$here/IntegrazioneAUA.xml" /tmp/solo1/applicazione/
echo "database solo1 on 127.0.0.1:$port, documents in $docs"
