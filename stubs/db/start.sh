#!/usr/bin/env bash
# Starts a throwaway PostgreSQL for the program on 127.0.0.1 (port PGPORT, default 55432) as the
# postgres user, and loads the schema and the sample data into the database ya0231.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
port=${PGPORT:-55432}
data=${PGDATA_DIR:-/tmp/ya0231-pg}
bin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)
if pg_isready -q -h 127.0.0.1 -p "$port"; then exit 0; fi
rm -rf "$data"; mkdir -p "$data"; chown postgres "$data"
su postgres -s /bin/sh -c "$bin/initdb -A trust -U postgres -E UTF8 --locale=C -D $data >/dev/null"
su postgres -s /bin/sh -c "$bin/pg_ctl -s -w -D $data -l $data/log -o '-h 127.0.0.1 -p $port -k /tmp' start"
psql -q -h 127.0.0.1 -p "$port" -U postgres -c "CREATE DATABASE ya0231"
cat "$here/schema.sql" "$here/data.sql" | psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -p "$port" -U postgres -d ya0231
