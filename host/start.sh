#!/usr/bin/env bash
# Starts the program on this machine: MariaDB with database/ loaded, the stand-ins of stubs/, then the web
# application of 010_OBRIVIA/src under fastcgi-mono-server4 behind nginx on 127.0.0.1 (through a unix socket).
# Build first (README). The program answers on http://127.0.0.1:${PORT:-8080}/.
set -euo pipefail
root="$(cd "$(dirname "$0")/.." && pwd)"
app="$root/010_OBRIVIA/src"
port="${PORT:-8080}"
export MONO_IOMAP=all
# Mono keeps what the program writes to the event log (Util.LogError) in this folder, beside the server log.
export MONO_EVENTLOG_TYPE=local:/tmp/backend-eventlog
missing=()
for p in mono-complete mono-fastcgi-server4 nginx-light mariadb-server; do dpkg -s "$p" >/dev/null 2>&1 || missing+=("$p"); done
if [ ${#missing[@]} -gt 0 ]; then apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${missing[@]}" >/dev/null; fi
bash "$root/database/setup.sh"
bash "$root/stubs/start.sh"
pkill -f fastcgi-mono-server4 >/dev/null 2>&1 || true
while pgrep -f fastcgi-mono-server4 >/dev/null; do sleep 0.2; done
rm -f /tmp/backend-fastcgi.sock
nohup fastcgi-mono-server4 /applications=/:"$app"/ /socket=unix:/tmp/backend-fastcgi.sock /printlog=true \
  > /tmp/backend-fastcgi.log 2>&1 &
for _ in $(seq 1 60); do [ -S /tmp/backend-fastcgi.sock ] && break; sleep 0.5; done
chmod 666 /tmp/backend-fastcgi.sock
sed -e "s#@APP@#$app#g" -e "s#@PORT@#$port#g" "$root/host/nginx.conf" > /tmp/backend-nginx.conf
nginx -s stop -c /tmp/backend-nginx.conf >/dev/null 2>&1 || true
sleep 1
nginx -c /tmp/backend-nginx.conf
echo "Back end on http://127.0.0.1:$port/ (fastcgi log: /tmp/backend-fastcgi.log)"
