#!/usr/bin/env bash
# Starts the OTS Details screen on http://127.0.0.1:PORT: builds src/App.vbproj (with stubs/), then
# runs fastcgi-mono-server4 behind nginx, both on 127.0.0.1. Ctrl-C stops both.
set -e
port=${1:?usage: start-web.sh PORT}
root=$(cd "$(dirname "$0")" && pwd)
dotnet build "$root/src/App.vbproj" -nologo -v q >&2
run=$(mktemp -d)
chmod 755 "$run"
fcgi=$(python3 -c 'import socket; s = socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
cat > "$run/nginx.conf" <<EOF
$( [ "$(id -u)" = 0 ] && echo "user root;" )
daemon off;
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
    listen 127.0.0.1:$port;
    root $root/src;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:$fcgi;
    }
  }
}
EOF
export MONO_IOMAP=all
fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:$fcgi &
fpid=$!
nginx -c "$run/nginx.conf" -p "$run" &
npid=$!
trap 'kill $fpid $npid 2>/dev/null; wait; rm -rf "$run"' INT TERM EXIT
echo "OTS Details: http://127.0.0.1:$port/UI_login.aspx" >&2
wait
