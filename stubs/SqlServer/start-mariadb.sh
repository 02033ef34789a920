#!/bin/bash
# Starts a private MariaDB instance for the SQL Server stand-in (the stand-in for Microsoft SQL Server
# hands its translated T-SQL to it). Usage: start-mariadb.sh [datadir] [port]
# Settings follow SQL Server's defaults where the code relies on them: case-insensitive table names,
# lenient conversions (no STRICT_*), no ONLY_FULL_GROUP_BY, zero dates allowed.
set -e
DATADIR=${1:-${MARIADB_DATADIR:-/tmp/lorsanix-mariadb}}
PORT=${2:-${MARIADB_PORT:-3306}}
SOCK=$DATADIR/mysqld.sock
if ! command -v mariadbd >/dev/null 2>&1 && ! [ -x /usr/sbin/mariadbd ]; then
  apt-get install -y mariadb-server >/dev/null
fi
mkdir -p "$DATADIR"
cat > "$DATADIR/my.cnf" <<CNF
[mysqld]
datadir=$DATADIR/data
socket=$SOCK
pid-file=$DATADIR/mysqld.pid
port=$PORT
bind-address=127.0.0.1
user=root
lower_case_table_names=1
sql_mode=NO_ENGINE_SUBSTITUTION,NO_BACKSLASH_ESCAPES,SIMULTANEOUS_ASSIGNMENT
character-set-server=latin1
collation-server=latin1_general_ci
innodb_strict_mode=0
skip-log-bin
max_allowed_packet=256M
innodb_buffer_pool_size=256M
innodb_flush_log_at_trx_commit=2
log-error=$DATADIR/error.log
CNF
if [ -S "$SOCK" ] && mariadb-admin --socket="$SOCK" -uroot ping >/dev/null 2>&1; then
  echo "MariaDB already running on $SOCK"; exit 0
fi
if [ ! -d "$DATADIR/data/mysql" ]; then
  mariadb-install-db --defaults-file="$DATADIR/my.cnf" --user=root --auth-root-authentication-method=normal >"$DATADIR/install.log" 2>&1
fi
nohup mariadbd --defaults-file="$DATADIR/my.cnf" >"$DATADIR/mariadbd.out" 2>&1 &
for i in $(seq 1 60); do
  if mariadb-admin --socket="$SOCK" -uroot ping >/dev/null 2>&1; then break; fi
  sleep 0.5
done
mariadb-admin --socket="$SOCK" -uroot ping >/dev/null
# root over TCP without a password, for the stand-in
mariadb --socket="$SOCK" -uroot -e "ALTER USER 'root'@'localhost' IDENTIFIED BY ''; CREATE USER IF NOT EXISTS 'root'@'127.0.0.1' IDENTIFIED BY ''; GRANT ALL ON *.* TO 'root'@'127.0.0.1' WITH GRANT OPTION; FLUSH PRIVILEGES;" 2>/dev/null || true
echo "MariaDB running: port $PORT, socket $SOCK"
