#!/usr/bin/env bash
# Starts LORSANIX on http://127.0.0.1:8080/LORSANIX/ : MariaDB and the SQL Server stand-in (which
# creates the databases from db/ when they are empty), the build, the outside systems' stand-ins
# (stubs/start-outside.sh), fastcgi-mono-server4 and nginx.
# Stop it with: bash start.sh stop
set -euo pipefail
ROOT="$(cd "$(dirname "$0")" && pwd)"
RUN=/tmp/lorsanix
export MONO_IOMAP=all DEBIAN_FRONTEND=noninteractive

stop() {
  [ -f $RUN/nginx.pid ] && kill "$(cat $RUN/nginx.pid)" 2>/dev/null || true
  [ -f $RUN/fastcgi.pid ] && kill "$(cat $RUN/fastcgi.pid)" 2>/dev/null || true
  bash "$ROOT/stubs/start-outside.sh" stop || true
  [ -f /tmp/lorsanix-sqlserver.pid ] && kill "$(cat /tmp/lorsanix-sqlserver.pid)" 2>/dev/null || true
  [ -f /tmp/lorsanix-mariadb/mysqld.pid ] && kill "$(cat /tmp/lorsanix-mariadb/mysqld.pid)" 2>/dev/null || true
  rm -f $RUN/nginx.pid $RUN/fastcgi.pid /tmp/lorsanix-sqlserver.pid
}
if [ "${1:-}" = "stop" ]; then stop; exit 0; fi

need=""
command -v mono >/dev/null || need="$need mono-complete"
command -v fastcgi-mono-server4 >/dev/null || need="$need mono-fastcgi-server4"
command -v nginx >/dev/null || need="$need nginx-light"
command -v mariadbd >/dev/null || need="$need mariadb-server"
if [ -n "$need" ]; then apt-get update -q && apt-get install -y -q $need; fi

mkdir -p $RUN/config $RUN/etiquetas $RUN/packinglist $RUN/easywms $RUN/basculas $RUN/adjuntos $RUN/temp $RUN/tarifas $RUN/xml "$ROOT/src/PDF"
[ -f $RUN/config/InterfazConfig.xml ] || cp "$ROOT/src/InterfazConfig.xml" $RUN/config/InterfazConfig.xml

bash "$ROOT/stubs/SqlServer/start.sh"
(cd "$ROOT/src" && dotnet build -nologo -v q)
bash "$ROOT/stubs/start-outside.sh"

stop_web() { [ -f $RUN/nginx.pid ] && kill "$(cat $RUN/nginx.pid)" 2>/dev/null || true; [ -f $RUN/fastcgi.pid ] && kill "$(cat $RUN/fastcgi.pid)" 2>/dev/null || true; }
stop_web
cd "$ROOT/src"
nohup fastcgi-mono-server4 /applications=/LORSANIX:"$ROOT/src/" /socket=tcp:127.0.0.1:9000 > $RUN/fastcgi.log 2>&1 &
echo $! > $RUN/fastcgi.pid
cat > $RUN/nginx.conf <<NGINX
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 256; }
http {
  access_log $RUN/nginx-access.log;
  client_body_temp_path $RUN/nginx-body;
  fastcgi_temp_path $RUN/nginx-fastcgi;
  proxy_temp_path $RUN/nginx-proxy;
  uwsgi_temp_path $RUN/nginx-uwsgi;
  scgi_temp_path $RUN/nginx-scgi;
  server {
    listen 127.0.0.1:8080;
    root $ROOT/src;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass 127.0.0.1:9000;
    }
  }
}
NGINX
nginx -c $RUN/nginx.conf
for i in $(seq 1 60); do
  code=$(curl -s -o /dev/null -w '%{http_code}' http://127.0.0.1:8080/LORSANIX/Personal/prs_LogIn.aspx || true)
  case "$code" in 000|502|503) sleep 1 ;; *) break ;; esac
done
echo "LORSANIX: http://127.0.0.1:8080/LORSANIX/Personal/prs_LogIn.aspx (RF: /LORSANIX/Radio/ra_Index2.aspx)"
