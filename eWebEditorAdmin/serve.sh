#!/usr/bin/env bash
# Serves the admin site on 127.0.0.1:PORT (default 8080): Mono's FastCGI server runs ASP.NET and
# nginx hands requests to it. SITE names the site folder (default: site/ beside this script).
# Build the .vbproj first: its output is the site's bin/.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
PORT=${PORT:-8080}
SITE=$(cd "${SITE:-$here/site}" && pwd)
run=$(mktemp -d)
cat > "$run/nginx.conf" <<CONF
daemon off;
master_process off;
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
  access_log off;
  client_body_temp_path $run/body;
  fastcgi_temp_path $run/fastcgi;
  proxy_temp_path $run/proxy;
  uwsgi_temp_path $run/uwsgi;
  scgi_temp_path $run/scgi;
  server {
    listen 127.0.0.1:$PORT;
    root $SITE;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass unix:$run/fastcgi.sock;
    }
  }
}
CONF
fastcgi-mono-server4 --applications=/:"$SITE" --socket=unix:"$run/fastcgi.sock" &
until [ -S "$run/fastcgi.sock" ]; do sleep 0.2; done
echo "Admin site: http://127.0.0.1:$PORT/admin/login.aspx"
exec nginx -e "$run/error.log" -c "$run/nginx.conf"
