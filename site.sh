#!/usr/bin/env bash
# The New Ticket page's host: PostgreSQL, an FTP server, Mono's FastCGI server behind nginx.
#   ./site.sh start   installs what is missing, builds, starts the services, prints the URL to open
#   ./site.sh stop    stops them
#   ./site.sh test    start, run the tests, stop
set -euo pipefail
ROOT=$(cd "$(dirname "$0")" && pwd)
RUN=$ROOT/.run
WEB_PORT=8080 FTP_PORT=2121 FCGI_PORT=9000
PACKAGES="mono-runtime libmono-system-web4.0-cil libmono-system-web-extensions4.0-cil libmono-system-web-services4.0-cil
  libmono-system-configuration4.0-cil libmono-system-data-datasetextensions4.0-cil libmono-system-data4.0-cil
  libmono-system-xml-linq4.0-cil mono-fastcgi-server4 nginx postgresql python3-pyftpdlib"

install() {
  if ! dpkg -s $PACKAGES >/dev/null 2>&1; then
    apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q --no-install-recommends $PACKAGES
  fi
  (cd "$ROOT" && npm ci --no-audit --no-fund)
  dotnet build "$ROOT/src/App.vbproj" -nologo -v q -clp:ErrorsOnly
}

start() {
  stop 2>/dev/null || true
  mkdir -p "$RUN/tmp"
  # PostgreSQL: a fresh database with the schema and the seed.
  pg_ctlcluster 15 main start 2>/dev/null || true
  runuser -u postgres -- psql -q -v ON_ERROR_STOP=1 <<SQL
DROP DATABASE IF EXISTS crm;
DO \$\$ BEGIN IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'crm') THEN CREATE ROLE crm LOGIN PASSWORD 'crm'; END IF; END \$\$;
CREATE DATABASE crm OWNER crm;
SQL
  PGPASSWORD=crm psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U crm crm -f "$ROOT/db/schema.sql" -f "$ROOT/db/seed.sql"
  # FTP: one folder for each seeded patient; the page makes CRMTickets/ in it.
  rm -rf "$RUN/ftp" && mkdir -p "$RUN/ftp/PatientDocs"
  for pt in $(PGPASSWORD=crm psql -At -h 127.0.0.1 -U crm crm -c "SELECT pt_no FROM patients"); do mkdir -p "$RUN/ftp/PatientDocs/$pt"; done
  nohup /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p $FTP_PORT -d "$RUN/ftp" -u crm -P crm -w >"$RUN/ftp.log" 2>&1 &
  echo $! >"$RUN/ftp.pid"
  nohup fastcgi-mono-server4 /socket=tcp:127.0.0.1:$FCGI_PORT /applications=/:"$ROOT/src/" >"$RUN/mono.log" 2>&1 &
  echo $! >"$RUN/mono.pid"
  cat >"$RUN/nginx.conf" <<NGINX
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
  include /etc/nginx/mime.types;
  access_log $RUN/nginx-access.log;
  client_body_temp_path $RUN/tmp/body; fastcgi_temp_path $RUN/tmp/fastcgi; proxy_temp_path $RUN/tmp/proxy;
  uwsgi_temp_path $RUN/tmp/uwsgi; scgi_temp_path $RUN/tmp/scgi;
  client_max_body_size 20m;
  server {
    listen 127.0.0.1:$WEB_PORT;
    root $ROOT/src;
    location /ckeditor/ { alias $ROOT/node_modules/ckeditor4/; }
    location = /jqueryui/js/jquery-1.9.0.js { alias $ROOT/node_modules/jquery/jquery.js; }
    location /PatientFiles/ { alias $RUN/ftp/; }
    location / {
      fastcgi_split_path_info ^(.+\.aspx)(/.*)\$;
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO \$fastcgi_path_info;
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
    }
  }
}
NGINX
  nginx -c "$RUN/nginx.conf"
  # Mono's host takes a while to answer its first request.
  for _ in $(seq 60); do
    curl -sf -o /dev/null "http://127.0.0.1:$WEB_PORT/CRMLogin.aspx" && break
    sleep 1
  done
}

stop() {
  [ -f "$RUN/nginx.pid" ] && nginx -c "$RUN/nginx.conf" -s stop 2>/dev/null || true
  for p in mono ftp; do
    if [ -f "$RUN/$p.pid" ]; then kill "$(cat "$RUN/$p.pid")" 2>/dev/null || true; rm -f "$RUN/$p.pid"; fi
  done
  pg_ctlcluster 15 main stop 2>/dev/null || true
}

case "${1:-}" in
  start)
    install; start
    echo "Open http://127.0.0.1:$WEB_PORT/CRMLogin.aspx?UserCode=U1&UserName=Asha%20Nair&HoCode=H1" ;;
  stop) stop ;;
  test)
    install; start
    trap stop EXIT
    dotnet test "$ROOT/tests/Tests.vbproj" -nologo ;;
  *) echo "usage: $0 start|stop|test" >&2; exit 2 ;;
esac
