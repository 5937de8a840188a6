#!/usr/bin/env bash
# Builds the site, makes its database from src/App_Data/schema.sql and serves it with nginx in front of
# fastcgi-mono-server4 on 127.0.0.1:$PORT (8080), the sign-in stand-in at /signin. "./start.sh stop" stops it.
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
port=${PORT:-8080}
run=$root/.run/$port
if [ -f "$run/fcgi.pid" ]; then
  kill "$(cat "$run/fcgi.pid")" 2>/dev/null || true
  nginx -p "$run" -c "$run/nginx.conf" -s stop 2>/dev/null || true
  rm -f "$run/fcgi.pid"
fi
[ "${1:-}" = stop ] && exit 0

if ! dpkg -s mono-complete mono-fastcgi-server4 nginx-light sqlite3 curl >/dev/null 2>&1; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete mono-fastcgi-server4 nginx-light sqlite3 curl
fi
dotnet build "$root/src/App.vbproj" -nologo -v q
dotnet build "$root/stubs/Stubs.vbproj" -nologo -v q
rm -f "$root/src/App_Data/site.db"
sqlite3 "$root/src/App_Data/site.db" < "$root/src/App_Data/schema.sql"
mkdir -p "$run" /tmp/survey1-mail

cat > "$run/nginx.conf" <<CONF
pid $run/nginx.pid;
error_log $run/nginx.log;
events {}
http {
  access_log off;
  server {
    listen 127.0.0.1:$port;
    root $root/src;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:$((port + 1));
    }
  }
}
CONF
fastcgi-mono-server4 /applications=/:"$root/src/",/signin:"$root/stubs/" /socket=tcp:127.0.0.1:$((port + 1)) > "$run/fcgi.log" 2>&1 &
echo $! > "$run/fcgi.pid"
nginx -p "$run" -c "$run/nginx.conf"
for _ in $(seq 120); do
  if curl -sf -o /dev/null "http://127.0.0.1:$port/survey1.aspx"; then
    echo "Open http://127.0.0.1:$port/survey1.aspx (sign in at http://127.0.0.1:$port/signin/signin.ashx)"
    exit 0
  fi
  sleep 1
done
echo "The site did not start: see $run/fcgi.log" >&2
exit 1
