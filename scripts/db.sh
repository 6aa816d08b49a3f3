#!/usr/bin/env bash
# The database stand-in: MariaDB in its Oracle mode on 127.0.0.1, data under .data/mariadb.
#   scripts/db.sh start    starts the server (if it is not up) and loads the schemas when their
#                          files changed since the last load (or on the first start)
#   scripts/db.sh stop     stops the server this script started
#   scripts/db.sh status   prints "running" or "stopped" (exit 0 / 1)
#   scripts/db.sh reset    drops both schemas and loads them again from the files
# Settings (environment, defaults below): CITAD_DB_PORT, CITAD_DB_NAME, CITAD_DB_GW_NAME,
# CITAD_DB_USER, CITAD_DB_PASSWORD. The programs connect with the Oracle data source
# "127.0.0.1:<port>/<schema>", user and password as below.
set -eu
cd "$(dirname "$0")/.."
ROOT=$(pwd)
PORT=${CITAD_DB_PORT:-3307}
DB=${CITAD_DB_NAME:-CITAD}
DBGW=${CITAD_DB_GW_NAME:-CITADGW}
DBUSER=${CITAD_DB_USER:-citad}
DBPASS=${CITAD_DB_PASSWORD:-citad}
DATA=$ROOT/.data/mariadb
SOCK=$DATA/mysqld.sock
ME=$(id -un)

client() { mariadb --no-defaults -uroot --socket="$SOCK" "$@"; }

running() { [ -S "$SOCK" ] && mariadb-admin --no-defaults -uroot --socket="$SOCK" ping >/dev/null 2>&1; }

# The files a load reads, in order: schema, then functions, then rows.
load_schema() { # $1 schema name, then the files
  local db=$1; shift
  client -e "CREATE DATABASE IF NOT EXISTS \`$db\` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci"
  for f in "$@"; do client --database="$db" < "$f"; done
}

load() {
  local main=(db/schema.sql stubs/oracle-functions/functions.sql db/seed.sql)
  local gw=(db/schema_gw.sql stubs/oracle-functions/functions.sql db/seed_gw.sql)
  local sum
  sum=$(cat "${main[@]}" "${gw[@]}" | sha1sum | cut -d' ' -f1)
  if [ "${1:-}" != force ] && [ -f "$DATA/loaded.sha1" ] && [ "$(cat "$DATA/loaded.sha1")" = "$sum" ]; then
    return 0
  fi
  client -e "DROP DATABASE IF EXISTS \`$DB\`; DROP DATABASE IF EXISTS \`$DBGW\`"
  load_schema "$DB" "${main[@]}"
  load_schema "$DBGW" "${gw[@]}"
  client -e "CREATE USER IF NOT EXISTS '$DBUSER'@'%' IDENTIFIED BY '$DBPASS';
    ALTER USER '$DBUSER'@'%' IDENTIFIED BY '$DBPASS';
    GRANT ALL ON \`$DB\`.* TO '$DBUSER'@'%'; GRANT ALL ON \`$DBGW\`.* TO '$DBUSER'@'%';
    GRANT PROCESS ON *.* TO '$DBUSER'@'%'; FLUSH PRIVILEGES"
  echo "$sum" > "$DATA/loaded.sha1"
}

start() {
  if ! running; then
    mkdir -p "$DATA"
    if [ ! -d "$DATA/db/mysql" ]; then
      mariadb-install-db --no-defaults --user="$ME" --datadir="$DATA/db" --lower-case-table-names=1 \
        --auth-root-authentication-method=normal --skip-test-db >"$DATA/install.log" 2>&1 \
        || { cat "$DATA/install.log" >&2; exit 1; }
    fi
    # setsid: the server does not belong to the caller's process group or terminal.
    setsid mariadbd --no-defaults --user="$ME" --datadir="$DATA/db" --socket="$SOCK" \
      --pid-file="$DATA/mysqld.pid" --log-error="$DATA/error.log" --tmpdir="$DATA" \
      --bind-address=127.0.0.1 --port="$PORT" --skip-name-resolve \
      --sql-mode=ORACLE --lower-case-table-names=1 \
      --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci \
      --innodb-buffer-pool-size=64M --max-connections=200 </dev/null >/dev/null 2>&1 &
    for _ in $(seq 1 60); do running && break; sleep 0.5; done
    running || { tail -20 "$DATA/error.log" >&2; exit 1; }
  fi
  load "${1:-}"
}

stop() {
  if running; then
    mariadb-admin --no-defaults -uroot --socket="$SOCK" shutdown
  fi
}

case "${1:-}" in
  start) start ;;
  stop) stop ;;
  reset) start force ;;
  status) if running; then echo running; else echo stopped; exit 1; fi ;;
  *) echo "usage: $0 start|stop|status|reset" >&2; exit 2 ;;
esac
