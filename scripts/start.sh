#!/bin/bash
# Installs what is missing, builds the site, creates the database "cas" afresh with the schema
# and the sample data, and starts fastcgi-mono-server4 behind nginx on 127.0.0.1:$PORT.
set -e
cd "$(dirname "$0")/.."
ROOT=$PWD
PORT=${PORT:-8080}
FCGI_PORT=${FCGI_PORT:-9000}
RUN=$ROOT/.run
PACKAGES="mono-devel mono-fastcgi-server4 nginx postgresql"
dpkg -s $PACKAGES >/dev/null 2>&1 ||
    { apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $PACKAGES >/dev/null; }

[ -d src/node_modules ] || (cd src && npm install --no-audit --no-fund --silent)
dotnet build src/App.vbproj -nologo -v q

# Database: PostgreSQL's own cluster, a fresh "cas" database owned by the role "cas".
PGVER=$(ls /etc/postgresql | sort -n | tail -1)
pg_ctlcluster $PGVER main start >/dev/null 2>&1 || true
su postgres -c "psql -q -v ON_ERROR_STOP=1" <<'SQL'
DROP DATABASE IF EXISTS cas WITH (FORCE);
DO $$ BEGIN
  IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'cas') THEN CREATE ROLE cas LOGIN PASSWORD 'cas'; END IF;
END $$;
CREATE DATABASE cas OWNER cas;
SQL
PGPASSWORD=cas psql -q -h 127.0.0.1 -U cas -d cas -v ON_ERROR_STOP=1 -f db/schema.sql -f stubs/sample-data.sql >/dev/null

# Web server: stop an earlier run, then fastcgi-mono-server4 with nginx in front.
mkdir -p "$RUN"
[ -f "$RUN/nginx.pid" ] && kill "$(cat "$RUN/nginx.pid")" 2>/dev/null || true
[ -f "$RUN/fastcgi.pid" ] && kill "$(cat "$RUN/fastcgi.pid")" 2>/dev/null || true
sleep 1
cat > "$RUN/nginx.conf" <<CONF
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
    access_log off;
    include /etc/nginx/mime.types;
    client_body_temp_path $RUN/body;
    fastcgi_temp_path $RUN/fastcgi;
    proxy_temp_path $RUN/proxy;
    uwsgi_temp_path $RUN/uwsgi;
    scgi_temp_path $RUN/scgi;
    server {
        listen 127.0.0.1:$PORT;
        root $ROOT/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass 127.0.0.1:$FCGI_PORT;
        }
    }
}
CONF
nohup fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:$FCGI_PORT > "$RUN/fastcgi.log" 2>&1 &
echo $! > "$RUN/fastcgi.pid"
nginx -c "$RUN/nginx.conf" -p "$RUN"

URL=http://127.0.0.1:$PORT/OP/VisitClosePendingList.aspx
for i in $(seq 60); do
    curl -sf -o /dev/null "$URL" && break
    sleep 1
done
echo "Page: $URL"
echo "Sample users: U001 (may close visits), U002 (may not), U003 (another hospital)"
