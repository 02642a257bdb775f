#!/usr/bin/env bash
# Builds the site and serves src/ on http://127.0.0.1:$PORT/WebForm1.aspx (PORT defaults to 8080)
# with fastcgi-mono-server4 behind nginx, until Ctrl-C or TERM.
set -e
cd "$(dirname "$0")"
dotnet build src -nologo -v q
PORT=${PORT:-8080}
FCGI=$((PORT + 1))
tmp=$(mktemp -d)
trap exit INT TERM
trap 'kill $(jobs -p) 2>/dev/null; wait; rm -rf "$tmp"' EXIT
cat > "$tmp/nginx.conf" <<CONF
daemon off;
pid $tmp/nginx.pid;
error_log $tmp/error.log;
events {}
http {
  access_log off;
  server {
    listen 127.0.0.1:$PORT;
    root $PWD/src;
    location / {
      fastcgi_pass 127.0.0.1:$FCGI;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:$FCGI &
nginx -p "$tmp" -e "$tmp/error.log" -c "$tmp/nginx.conf" &
echo "Serving http://127.0.0.1:$PORT/WebForm1.aspx"
wait -n
