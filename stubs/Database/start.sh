#!/usr/bin/env bash
# Stand-in database server: starts a local PostgreSQL cluster on 127.0.0.1:${EDGE_PG_PORT:-55432}, creates the
# database "edge" from schema.sql and data.sql, and prints the connection string the tests read from EDGE_DB.
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
export PGOPTIONS="-c client_min_messages=warning"
port="${EDGE_PG_PORT:-55432}"
dir="${EDGE_PG_DIR:-/tmp/edge-pg}"
bin="$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)"
# as root the server's commands run as the postgres user, from / (the clone's folder may be closed to that user)
as_pg() { if [ "$(id -u)" = 0 ]; then (cd / && runuser -u postgres -- "$@"); else "$@"; fi; }
if ! as_pg "$bin/pg_isready" -q -h 127.0.0.1 -p "$port"; then
  rm -rf "$dir"; mkdir -p "$dir"
  [ "$(id -u)" = 0 ] && chown postgres "$dir"
  as_pg "$bin/initdb" -D "$dir" -A trust -U postgres >/dev/null
  as_pg "$bin/pg_ctl" -s -D "$dir" -l "$dir/server.log" -o "-p $port -k $dir -c listen_addresses=127.0.0.1" start -w
fi
as_pg "$bin/psql" -q -h 127.0.0.1 -p "$port" -U postgres -c "drop database if exists edge" -c "create database edge" >/dev/null
cat "$here/schema.sql" "$here/data.sql" | as_pg "$bin/psql" -q -h 127.0.0.1 -p "$port" -U postgres -d edge -v ON_ERROR_STOP=1 -f - >/dev/null
echo "Host=127.0.0.1;Port=$port;Username=postgres;Database=edge"
