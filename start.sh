#!/usr/bin/env bash
# Installs what is missing, starts PostgreSQL with the mrd database, builds src/ and serves it on http://127.0.0.1:8080/.
set -e
cd "$(dirname "$0")"
ROOT=$PWD
RUN=$ROOT/.run
if ! dpkg -s mono-fastcgi-server4 nginx-light postgresql mono-devel >/dev/null 2>&1; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y mono-fastcgi-server4 nginx-light postgresql mono-devel
fi

service postgresql start
until su postgres -c "pg_isready -q"; do sleep 1; done
su postgres -c "psql -tAc \"SELECT 1 FROM pg_roles WHERE rolname = 'mrd'\"" | grep -q 1 ||
    su postgres -c "psql -c \"CREATE ROLE mrd LOGIN PASSWORD 'mrd'\""
su postgres -c "psql -tAc \"SELECT 1 FROM pg_database WHERE datname = 'mrd'\"" | grep -q 1 ||
    su postgres -c "createdb -O mrd mrd"
PGPASSWORD=mrd psql -h 127.0.0.1 -U mrd -d mrd -q -f db/schema.sql

dotnet build src/App.vbproj
cp stubs/Login.aspx src/Login.aspx

mkdir -p "$RUN"
[ -f "$RUN/nginx.pid" ] && kill "$(cat "$RUN/nginx.pid")" 2>/dev/null || true
pkill -f "fastcgi-mono-server4.*applications=/:$ROOT/src" || true
sleep 1
cat > "$RUN/nginx.conf" <<CONF
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
    access_log off;
    client_body_temp_path $RUN/client_body;
    proxy_temp_path $RUN/proxy;
    fastcgi_temp_path $RUN/fastcgi;
    uwsgi_temp_path $RUN/uwsgi;
    scgi_temp_path $RUN/scgi;
    server {
        listen 127.0.0.1:8080;
        root $ROOT/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
CONF
PATH="$ROOT/stubs:$PATH" MONO_IOMAP=all nohup fastcgi-mono-server4 "/applications=/:$ROOT/src" /socket=tcp:127.0.0.1:9000 > "$RUN/fastcgi.log" 2>&1 &
nginx -p "$RUN/" -c "$RUN/nginx.conf"

for i in $(seq 120); do
    curl -sf -o /dev/null "http://127.0.0.1:8080/missingchart_printpreview.aspx?Page=MissingChartList" && exit 0
    sleep 1
done
echo "The page did not answer; see $RUN/fastcgi.log" >&2
exit 1
