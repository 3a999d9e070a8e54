#!/bin/bash
# Starts the MariaDB that stands in for SQL Server (DESIGN.md): a private data folder, listening on
# 127.0.0.1 only, table names case-insensitive. A fresh data folder gets db/schema/*.sql loaded.
# Usage: db/mariadb.sh            (start, or nothing if it already answers)
#        db/mariadb.sh --reload   (drop the data folder and load the schema anew)
set -e
HERE=$(cd "$(dirname "$0")" && pwd)
DATA=${WA1_MARIADB_DIR:-/tmp/wa1-mariadb}
PORT=${WA1_MARIADB_PORT:-3306}
SOCK=$DATA/mariadb.sock
if [ ! -x /usr/sbin/mariadbd ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mariadb-server >/dev/null
fi
if [ "$1" = "--reload" ]; then
  mariadb-admin --socket="$SOCK" -uroot shutdown 2>/dev/null || true
  sleep 1; rm -rf "$DATA"
fi
if mariadb-admin --socket="$SOCK" -uroot ping >/dev/null 2>&1; then exit 0; fi
fresh=0
if [ ! -d "$DATA/data/mysql" ]; then
  mkdir -p "$DATA/data"
  mariadb-install-db --user=root --datadir="$DATA/data" --auth-root-authentication-method=socket >/dev/null
  fresh=1
fi
nohup /usr/sbin/mariadbd --user=root --datadir="$DATA/data" --socket="$SOCK" --port="$PORT" \
  --bind-address=127.0.0.1 --lower-case-table-names=1 --skip-name-resolve \
  --pid-file="$DATA/mariadb.pid" --log-error="$DATA/error.log" >/dev/null 2>&1 &
for i in $(seq 1 60); do
  mariadb-admin --socket="$SOCK" -uroot ping >/dev/null 2>&1 && break
  sleep 1
done
mariadb-admin --socket="$SOCK" -uroot ping >/dev/null
if [ $fresh = 1 ]; then
  for f in "$HERE"/schema/*.sql; do
    [ -e "$f" ] || continue
    mariadb --socket="$SOCK" -uroot < "$f"
  done
fi
