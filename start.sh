#!/bin/bash
# Builds when needed, then serves the Auditing screen on 127.0.0.1 with Debian's
# fastcgi-mono-server4 behind Debian's nginx, until stopped (Ctrl-C or a TERM signal).
# Usage: ./start.sh [PORT] [WEBROOT]    PORT: the argument, else $PORT, else 8080. WEBROOT: src/.
set -e
ROOT="$(cd "$(dirname "$0")" && pwd)"
PORT="${1:-${PORT:-8080}}"
WEBROOT="$(cd "${2:-$ROOT/src}" && pwd)"

if [ ! -f "$ROOT/src/bin/App.dll" ] || [ -n "$(find "$ROOT/src" "$ROOT/stubs" -newer "$ROOT/src/bin/App.dll" \( -name '*.vb' -o -name '*.vbproj' \) -print -quit)" ]; then
    dotnet build "$ROOT/src/App.vbproj" -nologo -v quiet
fi

RUN="$(mktemp -d)"
cat > "$RUN/nginx.conf" <<CONF
daemon off;
user $(id -un);
pid $RUN/nginx.pid;
error_log $RUN/error.log;
events {}
http {
    access_log off;
    client_body_temp_path $RUN/body;
    fastcgi_temp_path $RUN/fastcgi;
    proxy_temp_path $RUN/proxy;
    uwsgi_temp_path $RUN/uwsgi;
    scgi_temp_path $RUN/scgi;
    server {
        listen 127.0.0.1:$PORT;
        root $WEBROOT;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass unix:$RUN/fastcgi.sock;
        }
    }
}
CONF

PIDS=()
stop() { kill "${PIDS[@]}" 2>/dev/null; wait; rm -rf "$RUN"; }
trap stop EXIT
trap 'exit 0' INT TERM

(cd "$WEBROOT" && exec fastcgi-mono-server4 /applications=/:. "/socket=unix:$RUN/fastcgi.sock") &
PIDS+=($!)
nginx -p "$RUN" -c "$RUN/nginx.conf" &
PIDS+=($!)
echo "Serving http://127.0.0.1:$PORT/admin/auditing/default.aspx (Ctrl-C stops)"
wait
