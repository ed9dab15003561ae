#!/usr/bin/env bash
# Starts the program on this machine: MariaDB with database/ loaded, the stand-ins of stubs/, then the web
# application of 010_OBRIVIA/src under fastcgi-mono-server4 behind nginx, both on 127.0.0.1.
# Build first (README). The program answers on http://127.0.0.1:${PORT:-8080}/.
set -euo pipefail
root="$(cd "$(dirname "$0")/.." && pwd)"
app="$root/010_OBRIVIA/src"
port="${PORT:-8080}"
export MONO_IOMAP=all
bash "$root/database/setup.sh"
bash "$root/stubs/start.sh"
pkill -f fastcgi-mono-server4 >/dev/null 2>&1 || true
while pgrep -f fastcgi-mono-server4 >/dev/null; do sleep 0.2; done
nohup fastcgi-mono-server4 /applications=/:"$app"/ /socket=tcp:127.0.0.1:9000 /printlog=true \
  > /tmp/backend-fastcgi.log 2>&1 &
for _ in $(seq 1 60); do (exec 3<>/dev/tcp/127.0.0.1/9000) 2>/dev/null && break; sleep 0.5; done
sed -e "s#@APP@#$app#g" -e "s#@PORT@#$port#g" "$root/host/nginx.conf" > /tmp/backend-nginx.conf
nginx -s stop -c /tmp/backend-nginx.conf >/dev/null 2>&1 || true
sleep 1
nginx -c /tmp/backend-nginx.conf
echo "Back end on http://127.0.0.1:$port/ (fastcgi log: /tmp/backend-fastcgi.log)"
