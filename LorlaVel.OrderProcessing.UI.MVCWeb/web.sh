#!/usr/bin/env bash
# Starts the built web application on http://127.0.0.1:8080/ (Mono's FastCGI server behind nginx);
# "web.sh stop" stops it. Logs and pid files go to /tmp/lorlavel-web.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
run=/tmp/lorlavel-web
mkdir -p "$run"
if [ "${1:-}" = stop ]; then
    kill $(cat "$run/fastcgi.pid" "$run/nginx.pid" 2>/dev/null) 2>/dev/null || true
    exit 0
fi
nohup fastcgi-mono-server4 /applications=/:"$here/src" /socket=tcp:127.0.0.1:9000 > "$run/fastcgi.log" 2>&1 &
echo $! > "$run/fastcgi.pid"
nginx -p "$run/" -c "$here/nginx.conf"
for i in $(seq 120); do
    if curl -sf -o /dev/null http://127.0.0.1:8080/; then
        echo "Started: http://127.0.0.1:8080/"
        exit 0
    fi
    sleep 1
done
echo "The web application did not answer; see $run/fastcgi.log" >&2
exit 1
