#!/bin/bash
# Starts a throwaway PostgreSQL on 127.0.0.1:5499 with the SK5999 schema and sample data.
set -e
ROOT=$(cd "$(dirname "${BASH_SOURCE[0]}")/../.." && pwd)
BIN=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)
D=/tmp/sk5999-pg
P="-h 127.0.0.1 -p 5499"
$BIN/pg_isready -q $P && exit 0
cd /tmp
# Not reachable here: a folder left by an earlier server (its lock file naming a live process of another run) is thrown away
rm -rf $D && mkdir -p $D && chown postgres $D && chmod 700 $D
runuser -u postgres -- $BIN/initdb -D $D -A trust -U postgres -E UTF8 --no-locale >/dev/null
runuser -u postgres -- $BIN/pg_ctl -s -D $D -l $D/log -w start \
  -o "-c listen_addresses=127.0.0.1 -p 5499 -c unix_socket_directories=''"
psql $P -U postgres -qc "CREATE ROLE sk5999 LOGIN PASSWORD 'sk5999'"
psql $P -U postgres -qc "CREATE DATABASE sk5999 OWNER sk5999"
psql $P -U sk5999 -d sk5999 -q -v ON_ERROR_STOP=1 -1 -f "$ROOT/db/schema.sql" -f "$ROOT/stubs/db/sample.sql"
