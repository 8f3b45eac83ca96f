#!/usr/bin/env bash
# Starts MariaDB on this machine (127.0.0.1, port $DETAIL_DB_PORT or 3307, files in .run/) when it
# is not running, and on a new database loads the schema src/Detail.sql and creates the user
# lengow (password lengow) that the .config files name.
set -euo pipefail
cd "$(dirname "$0")"
RUN="$PWD/.run"; SOCK="$RUN/mysqld.sock"; PORT="${DETAIL_DB_PORT:-3307}"
sql() { mariadb --socket="$SOCK" -uroot "$@"; }
mkdir -p "$RUN"
if ! mariadb-admin --socket="$SOCK" -uroot ping >/dev/null 2>&1; then
  [ -d "$RUN/data/mysql" ] || mariadb-install-db --user="$(id -un)" --datadir="$RUN/data" --auth-root-authentication-method=socket >"$RUN/install.log"
  mariadbd --user="$(id -un)" --datadir="$RUN/data" --socket="$SOCK" --port="$PORT" --bind-address=127.0.0.1 \
    --pid-file="$RUN/mysqld.pid" >"$RUN/mysqld.log" 2>&1 &
  for _ in $(seq 60); do mariadb-admin --socket="$SOCK" -uroot ping >/dev/null 2>&1 && break; sleep 1; done
fi
if ! sql -e "USE Detail" 2>/dev/null; then
  sql < src/Detail.sql
  sql -e "DELETE FROM mysql.global_priv WHERE User=''; FLUSH PRIVILEGES;
    CREATE USER IF NOT EXISTS 'lengow'@'localhost' IDENTIFIED BY 'lengow'; GRANT ALL ON Detail.* TO 'lengow'@'localhost';"
fi
