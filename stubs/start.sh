#!/usr/bin/env bash
# Starts the stand-ins of stubs/ in the background on 127.0.0.1, unless they already answer.
cd "$(dirname "$0")"
up() { (exec 3<>/dev/tcp/127.0.0.1/18600) 2>/dev/null; }
if ! up; then
  nohup python3 services.py --port 18600 >/dev/null 2>&1 &
  for _ in $(seq 1 20); do up && break; sleep 0.5; done
fi
smtp_up() { (exec 3<>/dev/tcp/127.0.0.1/18625) 2>/dev/null; }
if ! smtp_up; then
  nohup python3 smtp_sink.py --port 18625 --dir /tmp/smtp-sink >/dev/null 2>&1 &
  for _ in $(seq 1 20); do smtp_up && break; sleep 0.5; done
fi
