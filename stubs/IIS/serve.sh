#!/usr/bin/env bash
# Stand-in for IIS (the web server SharePoint runs in): assembles a web root from the server's (003)
# build output, or from an installed farm, and serves it with fastcgi-mono-server4 behind nginx on 127.0.0.1.
# An .aspx address that is no file is a list's form page: pages/WebPartHost.aspx answers it.
#
# Usage: stubs/IIS/serve.sh [run|start|stop|assemble] [BUILD_DIR]
#   run       assemble the web root and serve in the foreground until Ctrl+C (the default)
#   start     assemble and serve in the background; returns once the server answers; writes <root>/tmp/serve.pid
#   stop      stops the server started by `start` on the same web root
#   assemble  only assemble the web root
# Settings (environment):
#   PORT             port on 127.0.0.1 (default 8080)
#   WEB_ROOT         the web root to assemble (default /tmp/belrelio-iis-$PORT)
#   BUILD_DIR        the server's build output (default 003_BELRELIOPowerWebForms/src/bin/Debug/net48)
#   SERVER_SRC       the server's source folder holding web.config and Layouts/ (default 003_BELRELIOPowerWebForms/src)
#   SHAREPOINT_FARM, SHAREPOINT_HIVE   passed through to the Mono process
#   INSTALLED=1      serve the farm as the setup installed it instead: the web.config of its web application at PORT
#                    (VirtualDirectories/PORT beside the farm file), the assemblies of the hive's GAC (where solutions
#                    deploy) with its BIN/Microsoft.SharePoint.dll, and _layouts from the hive's TEMPLATE/LAYOUTS
#   START_TIMEOUT    seconds `start` waits for the server to answer (default 60)

set -euo pipefail

HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
REPO="$(cd "$HERE/../.." && pwd)"

MODE="${1:-run}"
case "$MODE" in
    run|start|stop|assemble) shift || true ;;
    *) MODE=run ;;
esac

PORT="${PORT:-8080}"
SERVER_SRC="${SERVER_SRC:-$REPO/003_BELRELIOPowerWebForms/src}"
BUILD_DIR="${1:-${BUILD_DIR:-$SERVER_SRC/bin/Debug/net48}}"
WEB_ROOT="${WEB_ROOT:-/tmp/belrelio-iis-$PORT}"
START_TIMEOUT="${START_TIMEOUT:-60}"
TMP_DIR="$WEB_ROOT/tmp"
PID_FILE="$TMP_DIR/serve.pid"

stop_server() {
    [ -f "$PID_FILE" ] || { echo "serve.sh: no server running at $WEB_ROOT" >&2; return 0; }
    local pid
    for pid in $(cat "$PID_FILE"); do
        kill "$pid" 2>/dev/null || true
    done
    for _ in $(seq 1 50); do
        local alive=0
        for pid in $(cat "$PID_FILE"); do
            kill -0 "$pid" 2>/dev/null && alive=1
        done
        [ "$alive" = 0 ] && break
        sleep 0.1
    done
    for pid in $(cat "$PID_FILE"); do
        kill -9 "$pid" 2>/dev/null || true
    done
    rm -f "$PID_FILE" "$TMP_DIR/fastcgi.socket"
}

if [ "$MODE" = stop ]; then
    stop_server
    exit 0
fi

# --- assemble the web root ---
if [ "${INSTALLED:-0}" = 1 ]; then
    HIVE="${SHAREPOINT_HIVE:?serve.sh: INSTALLED=1 needs SHAREPOINT_HIVE}"
    CONFIG="$(dirname "${SHAREPOINT_FARM:?serve.sh: INSTALLED=1 needs SHAREPOINT_FARM}")/VirtualDirectories/$PORT/web.config"
    LAYOUTS="$HIVE/TEMPLATE/LAYOUTS"
    ASSEMBLIES=("$HIVE/BIN/Microsoft.SharePoint.dll" "$HIVE"/GAC/*.dll)
else
    CONFIG="$SERVER_SRC/web.config"
    LAYOUTS="$SERVER_SRC/Layouts"
    # the server's assemblies and their dependencies (BELRELIO.Licencing, the Microsoft.SharePoint stand-in, ...)
    ASSEMBLIES=("$BUILD_DIR"/*.dll "$BUILD_DIR"/*.pdb "$BUILD_DIR"/*.exe)
fi
for needed in "$CONFIG" "$LAYOUTS" "${ASSEMBLIES[0]}"; do
    if [ ! -e "$needed" ]; then
        echo "serve.sh: $needed not found (build 003 first, or install the farm for INSTALLED=1)" >&2
        exit 1
    fi
done
[ -f "$PID_FILE" ] && stop_server
rm -rf "$WEB_ROOT/bin" "$WEB_ROOT/_layouts" "$WEB_ROOT/web.config"
mkdir -p "$WEB_ROOT/bin" "$WEB_ROOT/_layouts" "$TMP_DIR"
for assembly in "${ASSEMBLIES[@]}"; do
    [ -f "$assembly" ] && cp "$assembly" "$WEB_ROOT/bin/"
done
cp "$CONFIG" "$WEB_ROOT/web.config"
cp -r "$LAYOUTS/." "$WEB_ROOT/_layouts/"
[ -d "$HERE/pages" ] && cp -r "$HERE/pages/." "$WEB_ROOT/"

if [ "$MODE" = assemble ]; then
    echo "$WEB_ROOT"
    exit 0
fi

# --- nginx in front of fastcgi-mono-server4 ---
if (exec 3<>"/dev/tcp/127.0.0.1/$PORT") 2>/dev/null; then
    echo "serve.sh: port $PORT on 127.0.0.1 is in use" >&2
    exit 1
fi
SOCKET="$TMP_DIR/fastcgi.socket"
rm -f "$SOCKET" "$TMP_DIR/nginx.pid"
USER_LINE=""
[ "$(id -u)" = 0 ] && USER_LINE="user root;"
cat > "$TMP_DIR/fastcgi.params" <<EOF
fastcgi_param QUERY_STRING \$query_string;
fastcgi_param REQUEST_METHOD \$request_method;
fastcgi_param CONTENT_TYPE \$content_type;
fastcgi_param CONTENT_LENGTH \$content_length;
fastcgi_param PATH_INFO "";
fastcgi_param REQUEST_URI \$request_uri;
fastcgi_param DOCUMENT_URI \$document_uri;
fastcgi_param DOCUMENT_ROOT \$document_root;
fastcgi_param SERVER_PROTOCOL \$server_protocol;
fastcgi_param GATEWAY_INTERFACE CGI/1.1;
fastcgi_param SERVER_SOFTWARE nginx;
fastcgi_param REMOTE_ADDR \$remote_addr;
fastcgi_param REMOTE_PORT \$remote_port;
fastcgi_param SERVER_ADDR \$server_addr;
fastcgi_param SERVER_PORT \$server_port;
fastcgi_param SERVER_NAME \$host;
fastcgi_param HTTP_HOST \$http_host;
EOF
cat > "$TMP_DIR/nginx.conf" <<EOF
$USER_LINE
worker_processes 1;
daemon off;
pid $TMP_DIR/nginx.pid;
error_log $TMP_DIR/nginx-error.log;
events { worker_connections 256; }
http {
    access_log $TMP_DIR/nginx-access.log;
    client_body_temp_path $TMP_DIR/nginx-body;
    fastcgi_temp_path $TMP_DIR/nginx-fastcgi;
    proxy_temp_path $TMP_DIR/nginx-proxy;
    scgi_temp_path $TMP_DIR/nginx-scgi;
    uwsgi_temp_path $TMP_DIR/nginx-uwsgi;
    client_max_body_size 200m;
    fastcgi_read_timeout 600s;
    server {
        listen 127.0.0.1:$PORT;
        server_name _;
        root $WEB_ROOT;
        # every site's _layouts is the one _layouts folder, as in SharePoint; the URL keeps the site's path
        location ~ ^/(.+?)/_layouts/(.*)\$ {
            fastcgi_pass unix:$SOCKET;
            include $TMP_DIR/fastcgi.params;
            fastcgi_param SCRIPT_NAME /_layouts/\$2;
            fastcgi_param SCRIPT_FILENAME \$document_root/_layouts/\$2;
        }
        # an .aspx address that is no file is a list's form page: the host page answers it, keeping the address
        location ~ \.aspx\$ {
            try_files \$uri @formpage;
            fastcgi_pass unix:$SOCKET;
            include $TMP_DIR/fastcgi.params;
            fastcgi_param SCRIPT_NAME \$fastcgi_script_name;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        }
        location @formpage {
            fastcgi_pass unix:$SOCKET;
            include $TMP_DIR/fastcgi.params;
            fastcgi_param SCRIPT_NAME /WebPartHost.aspx;
            fastcgi_param SCRIPT_FILENAME \$document_root/WebPartHost.aspx;
        }
        location / {
            fastcgi_pass unix:$SOCKET;
            include $TMP_DIR/fastcgi.params;
            fastcgi_param SCRIPT_NAME \$fastcgi_script_name;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        }
    }
}
EOF

# Mono 6.8 still maps the code's backslash paths ("\\Log\\") under MONO_IOMAP=all (letter case it no longer maps);
# SHAREPOINT_FARM and SHAREPOINT_HIVE reach the Mono process from the environment
export MONO_IOMAP=all

start_processes() {
    # Mono's OleDb (not implemented) throws again from its finalizer, which would end the server: the server
    # program's own config keeps an unhandled exception of a finalizer from doing so. A copy, since Mono reads
    # the config beside the program it runs.
    cp /usr/lib/mono/4.5/fastcgi-mono-server4.exe "$TMP_DIR/"
    printf '<?xml version="1.0" encoding="utf-8"?>\n<configuration>\n\t<dllmap dll="fpm_helper" target="libfpm_helper.so"/>\n\t<runtime><legacyUnhandledExceptionPolicy enabled="true" /></runtime>\n</configuration>\n' > "$TMP_DIR/fastcgi-mono-server4.exe.config"
    mono "$TMP_DIR/fastcgi-mono-server4.exe" --applications="/:$WEB_ROOT" --socket=unix --filename="$SOCKET" \
        --logfile="$TMP_DIR/fastcgi-mono.log" --loglevels=Standard < /dev/null &
    MONO_PID=$!
    nginx -p "$TMP_DIR" -c "$TMP_DIR/nginx.conf" < /dev/null &
    NGINX_PID=$!
    echo "$MONO_PID $NGINX_PID" > "$PID_FILE"
}

if [ "$MODE" = start ]; then
    start_processes > "$TMP_DIR/serve.log" 2>&1
    # the server answers once nginx listens (it writes its pid file then) and Mono has opened its socket (502 until then)
    deadline=$((SECONDS + START_TIMEOUT))
    while :; do
        if [ $SECONDS -ge $deadline ] || ! kill -0 "$MONO_PID" 2>/dev/null || ! kill -0 "$NGINX_PID" 2>/dev/null; then
            echo "serve.sh: server did not start (see $TMP_DIR/serve.log, $TMP_DIR/nginx-error.log)" >&2
            stop_server
            exit 1
        fi
        if [ -S "$SOCKET" ] && [ -s "$TMP_DIR/nginx.pid" ]; then
            status="$(curl -s -o /dev/null -w '%{http_code}' "http://127.0.0.1:$PORT/" || true)"
            [ "$status" != 000 ] && [ "$status" != 502 ] && break
        fi
        sleep 0.2
    done
    echo "serving $WEB_ROOT at http://127.0.0.1:$PORT/"
    exit 0
fi

trap 'stop_server; exit 0' INT TERM
start_processes
echo "serving $WEB_ROOT at http://127.0.0.1:$PORT/ (Ctrl+C stops)"
# when either process ends, the other is stopped too
wait -n || true
stop_server
exit 1

