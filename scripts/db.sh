#!/bin/bash
# Starts MariaDB on 127.0.0.1:3306 with a data folder of its own (.run/mysql). On a fresh folder it
# loads db/*.sql in name order into DB__TPPos and creates the site's user (sa, with the password
# text that the site's settings hand on). `scripts/db.sh reload` drops the folder first.
set -e
cd "$(dirname "$0")/.."
RUN="$PWD/.run"
DATA="$RUN/mysql"
SOCK="$RUN/mysqld.sock"
if [ "$1" = reload ]; then
  [ -f "$RUN/mysqld.pid" ] && kill "$(cat "$RUN/mysqld.pid")" 2>/dev/null && sleep 2 || true
  rm -rf "$DATA"
fi
mkdir -p "$RUN"
if mysqladmin --socket="$SOCK" -uroot ping >/dev/null 2>&1; then exit 0; fi
FRESH=
if [ ! -d "$DATA/mysql" ]; then
  mariadb-install-db --no-defaults --user=root --datadir="$DATA" --auth-root-authentication-method=socket >/dev/null
  FRESH=1
fi
mariadbd --no-defaults --user=root --datadir="$DATA" --socket="$SOCK" --pid-file="$RUN/mysqld.pid" \
  --bind-address=127.0.0.1 --port=3306 --log-error="$RUN/mysqld.err" --character-set-server=utf8mb4 \
  --collation-server=utf8mb4_general_ci --lower-case-table-names=1 &
for i in $(seq 60); do mysqladmin --socket="$SOCK" -uroot ping >/dev/null 2>&1 && break; sleep 1; done
if [ -n "$FRESH" ]; then
  {
    echo "CREATE DATABASE DB__TPPos CHARACTER SET utf8mb4; USE DB__TPPos;"
    cat db/*.sql
    echo "CREATE USER 'sa'@'localhost' IDENTIFIED BY '<DB_USER_PWD>'; CREATE USER 'sa'@'127.0.0.1' IDENTIFIED BY '<DB_USER_PWD>';"
    echo "GRANT ALL ON DB__TPPos.* TO 'sa'@'localhost'; GRANT ALL ON DB__TPPos.* TO 'sa'@'127.0.0.1';"
  } | mysql --socket="$SOCK" -uroot
fi
