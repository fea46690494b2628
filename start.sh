#!/usr/bin/env bash
# Builds and starts the Discharge Entry site on http://127.0.0.1:8080: PostgreSQL with the schema and
# demo data (loaded afresh), fastcgi-mono-server4 running the page, nginx in front of it.
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$(pwd)
RUN=$ROOT/.run
SITE=$RUN/site

need=()
for p in mono-devel mono-fastcgi-server4 nginx postgresql; do
  dpkg -s "$p" >/dev/null 2>&1 || need+=("$p")
done
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q "${need[@]}"
fi

npm install --no-audit --no-fund --silent
dotnet build src/App.vbproj -c Release -nologo -v q -clp:ErrorsOnly

# Site layout: the page answers at /IP/DischargeEntry.aspx, its scripts and styles sit at the root.
rm -rf "$SITE"
mkdir -p "$SITE/bin" "$SITE/IP" "$SITE/Script" "$SITE/CSS" "$SITE/jqueryui/css/cupertino"
cp src/bin/Release/*.dll "$SITE/bin/"
cp src/web.config "$SITE/"
cp src/Script/Discharge.js "$SITE/Script/"
cp node_modules/jquery/dist/jquery.min.js "$SITE/Script/jquery.js"
cp node_modules/jquery-ui-dist/jquery-ui.min.js "$SITE/Script/jquery-ui.js"
# The picker with the date formatter it depends on (the one its full build bundles reads 03 PM as 14:00).
cat node_modules/php-date-formatter/js/php-date-formatter.min.js node_modules/jquery-mousewheel/jquery.mousewheel.js \
    node_modules/jquery-datetimepicker/build/jquery.datetimepicker.min.js > "$SITE/Script/datetimepicker.js"
cp node_modules/jquery-ui-dist/jquery-ui.min.css "$SITE/jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
cp -r node_modules/jquery-ui-dist/images "$SITE/jqueryui/css/cupertino/"
cp node_modules/jquery-datetimepicker/build/jquery.datetimepicker.min.css "$SITE/CSS/jquery.datetimepicker.css"

# Database: role and database "discharge", schema and demo data loaded afresh.
service postgresql start >/dev/null
for i in $(seq 30); do su postgres -c "pg_isready -q -h 127.0.0.1" && break; sleep 1; done
su postgres -c "psql -q -v ON_ERROR_STOP=1" <<'SQL'
select 'create role discharge login password ''discharge''' where not exists (select 1 from pg_roles where rolname = 'discharge')\gexec
select 'create database discharge owner discharge' where not exists (select 1 from pg_database where datname = 'discharge')\gexec
SQL
PGPASSWORD=discharge PGOPTIONS="-c client_min_messages=warning" psql -q -h 127.0.0.1 -U discharge -d discharge -v ON_ERROR_STOP=1 -f db/schema.sql -f db/data.sql

# Web server: stop a running one, then fastcgi-mono-server4 on 127.0.0.1:9000 behind nginx on :8080.
[ -f "$RUN/nginx.pid" ] && kill "$(cat "$RUN/nginx.pid")" 2>/dev/null || true
[ -f "$RUN/fastcgi.pid" ] && kill "$(cat "$RUN/fastcgi.pid")" 2>/dev/null || true
sleep 1
export MONO_IOMAP=all
nohup fastcgi-mono-server4 /applications=/:"$SITE" /socket=tcp:127.0.0.1:9000 /logfile="$RUN/fastcgi.log" /loglevels=Error >"$RUN/mono.out" 2>&1 &
echo $! >"$RUN/fastcgi.pid"
cat >"$RUN/nginx.conf" <<CONF
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 64; }
http {
  include /etc/nginx/mime.types;
  access_log off;
  client_body_temp_path $RUN/nginx-body;
  fastcgi_temp_path $RUN/nginx-fastcgi;
  proxy_temp_path $RUN/nginx-proxy;
  uwsgi_temp_path $RUN/nginx-uwsgi;
  scgi_temp_path $RUN/nginx-scgi;
  server {
    listen 127.0.0.1:8080;
    root $SITE;
    location ~ \.(aspx|ashx|axd)\$ {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:9000;
    }
  }
}
CONF
nginx -c "$RUN/nginx.conf"

for i in $(seq 60); do
  curl -sf -o /dev/null "http://127.0.0.1:8080/SignIn.ashx?user=U001" && break
  sleep 1
done
echo "Discharge Entry is up. Sign in: http://127.0.0.1:8080/SignIn.ashx?user=U001"
