#!/usr/bin/env bash
# Installs what this machine lacks, builds the site, creates and fills the database (when it is
# new) and starts PostgreSQL, Mono's FastCGI server and nginx on 127.0.0.1.
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD
run=$root/run
mkdir -p "$run"

packages="mono-devel mono-fastcgi-server4 nginx-light postgresql"
if ! dpkg -s $packages >/dev/null 2>&1; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $packages >/dev/null
fi

dotnet build src/App.vbproj -nologo -v q
# jQuery and jQuery UI (with the cupertino theme the page links) from npm.
npm ci --no-audit --no-fund --silent
mkdir -p src/jqueryui/css/cupertino
cp node_modules/jquery/dist/jquery.min.js node_modules/jquery-ui/dist/jquery-ui.min.js src/jqueryui/
cp -r node_modules/jquery-ui/dist/themes/cupertino/images src/jqueryui/css/cupertino/
cp node_modules/jquery-ui/dist/themes/cupertino/jquery-ui.css src/jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css
cp stubs/SignIn.aspx src/SignIn.aspx

# PostgreSQL: Debian's cluster, with the role and database of src/web.config.
cluster=$(ls /etc/postgresql | sort -V | tail -n 1)
pg_ctlcluster "$cluster" main status >/dev/null 2>&1 || pg_ctlcluster "$cluster" main start
as_postgres() { su postgres -c "psql -qtAc \"$1\""; }
[ "$(as_postgres "SELECT 1 FROM pg_roles WHERE rolname = 'theatre'")" = 1 ] ||
    as_postgres "CREATE ROLE theatre LOGIN PASSWORD 'theatre'"
if [ "$(as_postgres "SELECT 1 FROM pg_database WHERE datname = 'theatre'")" != 1 ]; then
    as_postgres "CREATE DATABASE theatre OWNER theatre"
    PGPASSWORD=theatre PGOPTIONS=--client-min-messages=warning psql -h 127.0.0.1 -U theatre -d theatre -q -f db/theatre.sql
fi

# Mono's FastCGI server; its page compiler finds stubs/vbnc on PATH.
[ -f "$run/fastcgi.pid" ] && kill "$(cat "$run/fastcgi.pid")" 2>/dev/null && sleep 1
PATH="$root/stubs:$PATH" setsid nohup fastcgi-mono-server4 --applications=/:"$root/src" \
    --socket=tcp:127.0.0.1:9000 >"$run/fastcgi.log" 2>&1 &
echo $! >"$run/fastcgi.pid"

# nginx hands every request to the FastCGI server.
cat >"$run/nginx.conf" <<CONF
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:8080;
        root $root/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
CONF
[ -f "$run/nginx.pid" ] && kill "$(cat "$run/nginx.pid")" 2>/dev/null && sleep 1
nginx -c "$run/nginx.conf"

# The first request compiles the pages; wait for it.
for _ in $(seq 1 90); do
    curl -sf -o /dev/null http://127.0.0.1:8080/SignIn.aspx && break
    sleep 2
done
echo "Open http://127.0.0.1:8080/SignIn.aspx"
