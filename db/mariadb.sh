#!/bin/bash
# Start MariaDB for OBVANIA without systemd and load db/uts_DMS.sql once. Run as root.
# Usage: db/mariadb.sh         start the server if needed, load the schema if uts_DMS is missing
#        db/mariadb.sh stop    stop the server
set -eu

sql="$(cd "$(dirname "$0")" && pwd)/uts_DMS.sql"
datadir=/var/lib/mysql
sock=/run/mysqld/mysqld.sock
log=$datadir/obvania-mariadb.err
mode=NO_ENGINE_SUBSTITUTION

[ "$(id -u)" -eq 0 ] || { echo "mariadb.sh: run as root" >&2; exit 1; }

alive() { mariadb-admin --socket="$sock" --connect-timeout=2 ping >/dev/null 2>&1; }
wait_down() { for _ in $(seq 60); do alive || return 0; sleep 1; done; return 1; }

if [ "${1:-}" = stop ]; then
  if alive; then mariadb-admin --socket="$sock" shutdown; wait_down; fi
  exit 0
fi

# A server started by the package (Debian's own settings) is stopped and started again with ours.
if alive && [ "$(mariadb --socket="$sock" -N -e 'SELECT @@GLOBAL.sql_mode')" != "$mode" ]; then
  mariadb-admin --socket="$sock" shutdown
  wait_down
fi

if ! alive; then
  if [ ! -d "$datadir/mysql" ]; then
    install -d -o mysql -g mysql "$datadir"
    mariadb-install-db --no-defaults --user=mysql --datadir="$datadir" --skip-test-db >/dev/null
  fi
  install -d -o mysql -g mysql /run/mysqld
  bind=127.0.0.1
  if getent ahosts localhost | grep -q '^::1 '; then bind=127.0.0.1,::1; fi
  setsid mariadbd --no-defaults --user=mysql --datadir="$datadir" \
    --socket="$sock" --pid-file=/run/mysqld/mysqld.pid --log-error="$log" \
    --port=3306 --bind-address="$bind" --skip-name-resolve \
    --sql-mode="$mode" --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci \
    </dev/null >/dev/null 2>&1 &
  for _ in $(seq 60); do alive && break; sleep 1; done
  if ! alive; then
    echo "mariadb.sh: MariaDB did not start; last lines of $log:" >&2
    tail -n 20 "$log" >&2 || true
    exit 1
  fi
  echo "mariadb.sh: MariaDB started (bind-address $bind, port 3306)"
fi

if [ -z "$(mariadb --socket="$sock" -N -e "SHOW DATABASES LIKE 'uts_DMS'")" ]; then
  mariadb --socket="$sock" < "$sql"
  echo "mariadb.sh: loaded $sql"
fi
