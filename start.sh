#!/bin/bash
# Starts the site on http://127.0.0.1:${PORT:-8080}/: builds it and the sign-in stand-in, creates the
# database from the schema when it is absent, then serves both through fastcgi-mono-server4 behind nginx
# until stopped (Ctrl+C stops both servers).
set -e
cd "$(dirname "$0")"
port=${PORT:-8080} run=$(mktemp -d) && chmod 755 "$run"
dotnet build -v q -nologo src/App.vbproj >/dev/null
dotnet build -v q -nologo stubs/Obsalia/Login.vbproj >/dev/null
[ -f src/App_Data/site.db ] || sqlite3 src/App_Data/site.db < src/App_Data/schema.sql
cat > "$run/nginx.conf" <<CONF
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
  access_log off;
  client_body_temp_path $run; fastcgi_temp_path $run; proxy_temp_path $run; uwsgi_temp_path $run; scgi_temp_path $run;
  server {
    listen 127.0.0.1:$port;
    root $PWD/src;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass 127.0.0.1:$((port + 1));
    }
  }
}
CONF
trap 'kill $(jobs -p) 2>/dev/null; rm -rf "$run"' EXIT
trap exit INT TERM
fastcgi-mono-server4 /applications=/:$PWD/src,/Obsalia:$PWD/stubs/Obsalia /socket=tcp:127.0.0.1:$((port + 1)) &
nginx -c "$run/nginx.conf" -g 'daemon off;' &
echo "Serving http://127.0.0.1:$port/mailfaxreceipt.aspx"
wait -n
