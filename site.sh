#!/bin/bash
# Builds the site and serves it on 127.0.0.1: nginx in front of Mono's FastCGI server, which runs
# the site as / and the stand-ins of stubs/ as /stubs.
#   ./site.sh start [PORT]  serves in the foreground until stopped (PORT 8080 unless given)
#   ./site.sh test          serves on a loopback port, runs all tests, and stops the site
set -e
root=$(cd "$(dirname "$0")" && pwd)
run=$(mktemp -d)
trap 'kill $(jobs -p) 2>/dev/null; wait; rm -rf "$run"' EXIT
dotnet build "$root/src/App.vbproj" -nologo -v q

free_port() {
    python3 -c 'import socket; s=socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])'
}

serve() {
    fastcgi=$(free_port)
    cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log stderr;
events {}
http {
    access_log off;
    client_body_temp_path $run;
    fastcgi_temp_path $run;
    server {
        listen 127.0.0.1:$1;
        root $root/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:$fastcgi;
        }
    }
}
CONF
    PATH="$root/stubs:$PATH" fastcgi-mono-server4 --socket=tcp:127.0.0.1:$fastcgi \
        --applications=/:"$root/src",/stubs:"$root/stubs" &
    nginx -c "$run/nginx.conf" &
    echo "Serving http://127.0.0.1:$1/mobile/CydeTec/user/survey3.aspx"
}

case "$1" in
start)
    serve "${2:-8080}"
    wait -n ;;
test)
    port=$(free_port)
    serve "$port"
    for i in $(seq 60); do curl -sf -o /dev/null "http://127.0.0.1:$port/mobile/CydeTec/user/survey3.aspx" && break; sleep 1; done
    SITE_URL="http://127.0.0.1:$port" dotnet test "$root/tests" -nologo ;;
*)
    sed -n '4,5p' "$0"; exit 2 ;;
esac
