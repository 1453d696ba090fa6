#!/usr/bin/env bash
# Starts MariaDB if it is not running, loads db/schema.sql, builds, and serves the service at
# http://127.0.0.1:$PORT/Service.asmx (PORT 8080 and FCGI_PORT 9000 unless set) through fastcgi-mono-server4 behind nginx.
set -e
cd "$(dirname "$0")/.."
PORT=${PORT:-8080}
FCGI_PORT=${FCGI_PORT:-9000}
SRC=$(pwd)/src
if ! mysqladmin ping >/dev/null 2>&1; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  (mysqld_safe >/dev/null 2>&1 &)
  for i in $(seq 60); do mysqladmin ping >/dev/null 2>&1 && break; sleep 1; done
fi
mysql < db/schema.sql
dotnet build src/App.vbproj -nologo -v q
pkill -f "fastcgi-mono-server4.*tcp:127.0.0.1:$FCGI_PORT" || true
CONF=/tmp/backend-nginx-$PORT.conf
[ -f $CONF ] && nginx -c $CONF -s stop 2>/dev/null || true
sleep 1
cat > $CONF <<NGINX
pid /tmp/backend-nginx-$PORT.pid;
error_log /tmp/backend-nginx-$PORT.err;
events {}
http {
  access_log off;
  server {
    listen 127.0.0.1:$PORT;
    root $SRC;
    location / {
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
NGINX
MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:$SRC /socket=tcp:127.0.0.1:$FCGI_PORT > /tmp/backend-$PORT.log 2>&1 &
nginx -c $CONF
for i in $(seq 60); do
  curl -sf -d "Key=backend&Cmd=200&Param=" http://127.0.0.1:$PORT/Service.asmx/ReturnValue >/dev/null && break
  sleep 2
done
echo "serving http://127.0.0.1:$PORT/Service.asmx (log: /tmp/backend-$PORT.log)"
