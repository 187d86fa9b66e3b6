#!/bin/bash
# Installs what is missing, builds, and serves the site on http://127.0.0.1:${PORT:-8080}/ (MariaDB,
# fastcgi-mono-server4 on port PORT+1000 for src/, nginx in front) until stopped with Ctrl+C.
set -e
cd "$(dirname "$0")/.."
ROOT="$PWD"; RUN="$ROOT/.run"; PORT="${PORT:-8080}"; FCGI=$((PORT + 1000)); CONF="$RUN/nginx-$PORT.conf"
bash scripts/install.sh
dotnet build src/CronoWEB.vbproj -nologo -v q
bash scripts/db.sh
mkdir -p "$RUN/nginx" "$RUN/tmp-$PORT" src/RptFiles
cat > "$CONF" <<CONF
daemon off;
pid $RUN/nginx-$PORT.pid;
error_log $RUN/nginx-$PORT.err;
events {}
http {
  access_log off;
  client_body_temp_path $RUN/nginx; fastcgi_temp_path $RUN/nginx; proxy_temp_path $RUN/nginx;
  uwsgi_temp_path $RUN/nginx; scgi_temp_path $RUN/nginx;
  server {
    listen 127.0.0.1:$PORT;
    root $ROOT/src;
    location / {
      fastcgi_pass 127.0.0.1:$FCGI;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
trap 'kill $(jobs -p) 2>/dev/null' EXIT
trap 'exit 0' INT TERM
PATH="$ROOT/stubs:$PATH" MONO_IOMAP=all TMPDIR="$RUN/tmp-$PORT" fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:$FCGI > "$RUN/fastcgi-$PORT.log" 2>&1 &
nginx -c "$CONF" &
echo "CronoWEB: http://127.0.0.1:$PORT/"
wait
