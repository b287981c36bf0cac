#!/usr/bin/env bash
# Starts the local MariaDB server that stands in for SQL Server (see README), on 127.0.0.1:3307,
# with its data in .mariadb/ (ignored by git); installs mariadb-server first when it is missing.
# Then makes the database "backend" anew and loads every Database/*.sql file in name order.
# Running it again reuses a running server and reloads the database.
set -e
cd "$(dirname "$0")/.."
data="$PWD/.mariadb"
sock="$data/mysqld.sock"
port=3307

if ! command -v mariadbd >/dev/null; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mariadb-server >/dev/null
fi

if ! mariadb-admin --no-defaults --socket="$sock" -uroot ping >/dev/null 2>&1; then
  if [ ! -d "$data/mysql" ]; then
    mkdir -p "$data"
    mariadb-install-db --no-defaults --datadir="$data" --user=root --auth-root-authentication-method=normal \
      --lower-case-table-names=1 >"$data/install.log" 2>&1
  fi
  setsid mariadbd --no-defaults --datadir="$data" --socket="$sock" --pid-file="$data/mysqld.pid" \
    --port=$port --bind-address=127.0.0.1 --user=root --lower-case-table-names=1 \
    --log-error="$data/error.log" </dev/null >/dev/null 2>&1 &
  for _ in $(seq 1 60); do
    mariadb-admin --no-defaults --socket="$sock" -uroot ping >/dev/null 2>&1 && break
    sleep 1
  done
fi

sql() { mariadb --no-defaults --socket="$sock" -uroot "$@"; }
sql <<'SQL'
DROP DATABASE IF EXISTS backend;
CREATE DATABASE backend;
CREATE USER IF NOT EXISTS 'backend'@'127.0.0.1' IDENTIFIED BY 'backend';
GRANT ALL ON backend.* TO 'backend'@'127.0.0.1';
SQL
for f in $(ls Database/*.sql | sort); do
  sql backend <"$f"
done
echo "database backend ready on 127.0.0.1:$port"
