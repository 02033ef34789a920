#!/bin/bash
# Starts the stand-in for Microsoft SQL Server: a private MariaDB (start-mariadb.sh) and the TDS
# listener (this folder's program) in the background, then waits until the port answers.
# Usage: start.sh [--port 1433] [--db-dir <repo>/db] [--mariadb-port 3306] [--datadir /tmp/lorsanix-mariadb]
# Creates the LORSANIX database from the db/ folder's T-SQL files when it is empty, then loads the
# host system's procedures (../HostProcedures/<database>.sql, MariaDB SQL) into their databases.
set -e
HERE=$(cd "$(dirname "$0")" && pwd)
ROOT=$(cd "$HERE/../.." && pwd)
PORT=${SQLSERVER_PORT:-1433}
DBDIR=${SQLSERVER_DB_DIR:-$ROOT/db}
MPORT=${MARIADB_PORT:-3306}
DATADIR=${MARIADB_DATADIR:-/tmp/lorsanix-mariadb}
LOG=${SQLSERVER_LOG:-/tmp/lorsanix-sqlserver.log}
while [ $# -gt 0 ]; do
  case "$1" in
    --port) PORT=$2; shift 2;;
    --db-dir) DBDIR=$2; shift 2;;
    --mariadb-port) MPORT=$2; shift 2;;
    --datadir) DATADIR=$2; shift 2;;
    *) echo "unknown argument $1"; exit 2;;
  esac
done
host_procedures() {
  for f in "$HERE/../HostProcedures/"*.sql; do
    mariadb -h 127.0.0.1 -P "$MPORT" -u root "$(basename "$f" .sql)" < "$f" || return 1
  done
}
if (echo > /dev/tcp/127.0.0.1/$PORT) 2>/dev/null; then echo "port $PORT already answers"; host_procedures; exit 0; fi
"$HERE/start-mariadb.sh" "$DATADIR" "$MPORT"
dotnet build "$HERE/SqlServer.vbproj" -nologo -v q -c Release -o "$HERE/bin/out" >/tmp/lorsanix-sqlserver-build.log 2>&1 || { cat /tmp/lorsanix-sqlserver-build.log; exit 1; }
ARGS=(--port "$PORT" --mysql "Server=127.0.0.1;Port=$MPORT;User ID=root;Password=" --refuse-login Licencias --share-tables LORSANIXInterfaz)
[ -d "$DBDIR" ] && ARGS+=(--db-dir "$DBDIR")
nohup dotnet "$HERE/bin/out/SqlServerStandIn.dll" "${ARGS[@]}" >"$LOG" 2>&1 &
echo $! > /tmp/lorsanix-sqlserver.pid
for i in $(seq 1 600); do
  if (echo > /dev/tcp/127.0.0.1/$PORT) 2>/dev/null; then echo "SQL Server stand-in answering on 127.0.0.1:$PORT (log $LOG)"; host_procedures; exit $?; fi
  if ! kill -0 "$(cat /tmp/lorsanix-sqlserver.pid)" 2>/dev/null; then echo "stand-in exited:"; cat "$LOG"; exit 1; fi
  sleep 0.5
done
echo "stand-in did not answer on port $PORT"; cat "$LOG"; exit 1
