#!/usr/bin/env bash
# Builds the site, starts PostgreSQL, Mono's FastCGI host and nginx, and serves
# http://127.0.0.1:${PORT:-8080}/ until stopped.
set -e
cd "$(dirname "$0")"
ROOT=$PWD
PORT=${PORT:-8080}
RUN=$ROOT/.run/$PORT
mkdir -p "$RUN"

npm install --no-audit --no-fund --silent
dotnet build src/App.vbproj -nologo -v q

pg_ctlcluster "$(ls /etc/postgresql | sort -V | tail -n 1)" main start 2>/dev/null || true
until runuser -u postgres -- pg_isready -q -h 127.0.0.1; do sleep 1; done
sql() { (cd / && runuser -u postgres -- psql -qtAc "$1"); }
[ "$(sql "SELECT 1 FROM pg_roles WHERE rolname = 'indent'")" = 1 ] || sql "CREATE ROLE indent LOGIN PASSWORD 'indent'"
[ "$(sql "SELECT 1 FROM pg_database WHERE datname = 'indent'")" = 1 ] || sql "CREATE DATABASE indent OWNER indent"
PGOPTIONS=--client-min-messages=warning PGPASSWORD=indent psql -q -h 127.0.0.1 -U indent -d indent -v ON_ERROR_STOP=1 -f src/App_Data/Indent.sql

cat > "$RUN/nginx.conf" <<CONF
user root root;
error_log stderr;
pid $RUN/nginx.pid;
events {}
http {
    include /etc/nginx/mime.types;
    access_log off;
    client_body_temp_path $RUN;
    server {
        listen 127.0.0.1:$PORT;
        location /node_modules/ { root $ROOT; }
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME $ROOT/src\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass 127.0.0.1:$((PORT + 1));
        }
    }
}
CONF

trap 'kill $(jobs -p) 2>/dev/null' EXIT
trap exit INT TERM
PATH=$ROOT/tools:$PATH fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:$((PORT + 1)) &
nginx -p "$RUN" -c "$RUN/nginx.conf" -g 'daemon off;' &
echo "Serving http://127.0.0.1:$PORT/ (stop with Ctrl+C)"
wait
