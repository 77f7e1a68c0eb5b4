#!/usr/bin/env bash
# Starts the stand-in for the host's database: MariaDB from Debian's package on a private data
# folder, on 127.0.0.1:33061, and loads stubs/schema.sql. Does nothing where it already runs.
set -e
dir=${INTRASELL_DB:-/tmp/intrasell-db}
db() { mariadb --no-defaults --socket="$dir/sock" -uroot "$@"; }
db -e 'SELECT 1' >/dev/null 2>&1 && exit 0
[ -d "$dir/mysql" ] || mariadb-install-db --no-defaults --datadir="$dir" --auth-root-authentication-method=normal --user="$(id -un)" >/dev/null
mariadbd --no-defaults --datadir="$dir" --socket="$dir/sock" --port=33061 --bind-address=127.0.0.1 --user="$(id -un)" >"$dir.log" 2>&1 &
for _ in $(seq 30); do db -e 'SELECT 1' >/dev/null 2>&1 && break; sleep 1; done
db < "$(dirname "$0")/schema.sql"
