#!/usr/bin/env bash
# Starts PostgreSQL (creating and loading the database when it is empty), Mono's FastCGI server and nginx,
# all on 127.0.0.1, and prints the sign-in URL. Run ./build.sh first. Run again to restart the site.
set -euo pipefail
cd "$(dirname "$0")"
root=$(pwd)
run="$root/.run"
pgbin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
pgport=5433 fcgiport=9000 webport=${WEB_PORT:-8080}
mkdir -p "$run"
chmod 755 "$run"
as_pg() { runuser -u postgres -- "$@"; }

if [ ! -d "$run/pgdata" ]; then
  mkdir "$run/pgdata" && chown postgres "$run/pgdata"
  as_pg "$pgbin/initdb" -D "$run/pgdata" -U postgres -A trust >/dev/null
fi
if ! as_pg "$pgbin/pg_ctl" -D "$run/pgdata" status >/dev/null 2>&1; then
  as_pg "$pgbin/pg_ctl" -D "$run/pgdata" -l "$run/pgdata/server.log" -w \
    -o "-p $pgport -c listen_addresses=127.0.0.1 -k $run/pgdata" start >/dev/null
fi
psql_pg() { psql -h 127.0.0.1 -p $pgport -U postgres -v ON_ERROR_STOP=1 -q "$@"; }
if [ -z "$(psql_pg -tAc "select 1 from pg_database where datname = 'pharmacy'")" ]; then
  psql_pg -c "create role pharmacy login password 'pharmacy'" -c "create database pharmacy owner pharmacy"
  PGPASSWORD=pharmacy psql -h 127.0.0.1 -p $pgport -U pharmacy -d pharmacy -v ON_ERROR_STOP=1 -q \
    -f db/schema.sql -f stubs/masterdata.sql
fi

# Mono's ASP.NET behind nginx; a restart ends the ones this script started before.
for name in fastcgi nginx; do
  if [ -f "$run/$name.pid" ]; then kill "$(cat "$run/$name.pid")" 2>/dev/null || true; rm -f "$run/$name.pid"; sleep 1; fi
done
setsid fastcgi-mono-server4 /applications=/:"$root/web/" /socket=tcp:127.0.0.1:$fcgiport \
  >"$run/fastcgi.log" 2>&1 < /dev/null &
echo $! > "$run/fastcgi.pid"
mkdir -p "$run/nginx"
cat > "$run/nginx.conf" <<CONF
worker_processes 1;
pid $run/nginx.pid;
error_log $run/nginx/error.log;
events { worker_connections 64; }
http {
  include /etc/nginx/mime.types;
  access_log off;
  client_body_temp_path $run/nginx/body;
  fastcgi_temp_path $run/nginx/fastcgi;
  proxy_temp_path $run/nginx/proxy;
  uwsgi_temp_path $run/nginx/uwsgi;
  scgi_temp_path $run/nginx/scgi;
  server {
    listen 127.0.0.1:$webport;
    root $root/web;
    location ~ \.(aspx|axd)(/|\$) {
      fastcgi_pass 127.0.0.1:$fcgiport;
      include /etc/nginx/fastcgi_params;
      fastcgi_split_path_info ^(.+\.(?:aspx|axd))(/.*)\$;
      fastcgi_param PATH_INFO \$fastcgi_path_info;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
    location = /Script/jquery-1.4.1.min.js { alias $root/node_modules/jquery/dist/jquery.min.js; }
    location = /Script/jquery-ui.min.js { alias $root/node_modules/jquery-ui-dist/jquery-ui.min.js; }
    location = /Script/jquery.blockUI.js { alias $root/node_modules/jquery-blockui/jquery.blockUI.js; }
    location = /jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css { alias $root/node_modules/jquery-ui-dist/jquery-ui.min.css; }
    location = /Script/NewCalendar.min.js { alias $root/stubs/NewCalendar.min.js; }
  }
}
CONF
nginx -c "$run/nginx.conf"

# The first request compiles nothing, but Mono loads the site: wait until the sign-in page answers.
for _ in $(seq 1 60); do
  curl -s -o /dev/null "http://127.0.0.1:$webport/Login.aspx" && break
  sleep 1
done
echo "Site: http://127.0.0.1:$webport/PharmacyStore/QuotationManufAndSupplierWise.aspx"
echo "Sign in: http://127.0.0.1:$webport/Login.aspx?UserCode=U1&UserName=ANNA%20STOREKEEPER&HoCode=H1&StoreCounter=ST1"
