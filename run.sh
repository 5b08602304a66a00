#!/usr/bin/env bash
# Serves the web root on loopback: Mono's FastCGI server (on port + 1) behind nginx (on port).
# Usage: bash run.sh [port] [web root]    defaults: 8080 and src/ beside this script.
# Stops both servers when it ends.
set -eu
port=${1:-8080}
root=$(cd "${2:-$(dirname "$0")/src}" && pwd)
work=$(mktemp -d)
cat > "$work/nginx.conf" <<CONF
worker_processes 1;
pid $work/nginx.pid;
error_log $work/error.log;
events {}
http {
    access_log off;
    client_body_temp_path $work/body;
    fastcgi_temp_path $work/fastcgi;
    server {
        listen 127.0.0.1:$port;
        root $root;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:$((port + 1));
        }
    }
}
CONF
fastcgi-mono-server4 /applications=/:"$root" /socket=tcp:127.0.0.1:$((port + 1)) &
mono_pid=$!
nginx -c "$work/nginx.conf" -g 'daemon off;' &
nginx_pid=$!
trap 'kill $nginx_pid $mono_pid 2>/dev/null; wait; rm -rf "$work"' EXIT
trap 'exit 0' INT TERM
echo "Serving $root on http://127.0.0.1:$port/"
wait
