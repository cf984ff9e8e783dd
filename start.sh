#!/usr/bin/env bash
# Builds WebSuite and serves the site on http://127.0.0.1:PORT/ (8080 unless given) through nginx in
# front of fastcgi-mono-server4, both on 127.0.0.1. Stops both on Ctrl-C.
# Usage: ./start.sh [--no-build] [PORT] [WEB_ROOT]   (WEB_ROOT defaults to WebSuite)
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
build=1
if [ "${1:-}" = "--no-build" ]; then build=0; shift; fi
port=${1:-8080}
root=$(cd "${2:-$here/WebSuite}" && pwd)
if [ $build = 1 ]; then
    dotnet build "$here/WebSuite/WebSuite.vbproj" -nologo -v q
fi
if [ "$port" -lt 50000 ]; then fcgi=$((port + 10000)); else fcgi=$((port - 10000)); fi
run=$(mktemp -d /tmp/websuite-host.XXXXXX)
mkdir -p "$run/tmp"
# nginx's workers run as nobody: they write request bodies and large answers there
chmod 755 "$run" && chmod 777 "$run/tmp"
cat > "$run/nginx.conf" <<CONF
worker_processes 1;
pid $run/nginx.pid;
error_log $run/error.log;
daemon off;
events { worker_connections 256; }
http {
    access_log off;
    client_body_temp_path $run/tmp/body;
    fastcgi_temp_path $run/tmp/fastcgi;
    proxy_temp_path $run/tmp/proxy;
    uwsgi_temp_path $run/tmp/uwsgi;
    scgi_temp_path $run/tmp/scgi;
    client_max_body_size 20m;
    server {
        listen 127.0.0.1:$port;
        root $root;
        index default.aspx;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_index default.aspx;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:$fcgi;
        }
    }
}
CONF
export MONO_IOMAP=all
fastcgi-mono-server4 /applications=/:"$root" /socket=tcp:127.0.0.1:$fcgi /printlog=false > "$run/fastcgi.log" 2>&1 &
mono_pid=$!
nginx -c "$run/nginx.conf" 2> "$run/nginx.log" &
nginx_pid=$!
trap 'kill $nginx_pid $mono_pid 2>/dev/null; wait; rm -rf "$run"' EXIT
trap 'exit 0' INT TERM
echo "WebSuite: http://127.0.0.1:$port/"
wait
