#!/usr/bin/env python3
"""Stand-in for the outside HTTP services that the program calls, on 127.0.0.1 only; the settings
(elvavelConfig.json) point the program at it. Each answer is worked out from the request.

- Google Translate v2 (GET or POST .../language/translate/v2 with key, q (repeated) and target):
  each text comes back marked with the target language, "<target>: <text>". No key: 403.
- SMS gateway (POST .../sms/send with to and text, the setting SmsServiceUrl): keeps the message and answers its
  id, number and count of 160-character parts; a number that is not 6 to 15 digits (with an optional +): 400.
  GET .../sms/messages (optionally with to) lists the kept messages.
"""
import argparse
import json
import re
import threading
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, urlparse


def translate(params):
    if not params.get("key"):
        return 403, {"error": {"code": 403, "message": "The request is missing a valid API key."}}
    target = params.get("target", [""])[0]
    texts = params.get("q", [])
    if not target or not texts:
        return 400, {"error": {"code": 400, "message": "Missing target or q."}}
    return 200, {"data": {"translations": [{"translatedText": f"{target}: {q}"} for q in texts]}}


SMS_KEPT, SMS_LOCK = [], threading.Lock()


def sms_send(params):
    to, text = params.get("to", [""])[0], params.get("text", [""])[0]
    if not re.fullmatch(r"\+?[0-9]{6,15}", to.replace(" ", "")) or not text:
        return 400, {"error": {"code": 400, "message": "A valid to and a text are needed."}}
    with SMS_LOCK:
        message = {"id": len(SMS_KEPT) + 1, "to": to, "text": text, "parts": (len(text) + 159) // 160}
        SMS_KEPT.append(message)
    return 200, dict(message, status="accepted")


def sms_messages(params):
    to = params.get("to", [None])[0]
    with SMS_LOCK:
        return 200, {"messages": [m for m in SMS_KEPT if to is None or m["to"] == to]}


ROUTES = {"/language/translate/v2": translate, "/sms/send": sms_send, "/sms/messages": sms_messages}


class Handler(BaseHTTPRequestHandler):
    def answer(self, extra=""):
        url = urlparse(self.path)
        params = parse_qs(url.query)
        for key, values in parse_qs(extra).items():
            params.setdefault(key, []).extend(values)
        route = next((r for p, r in ROUTES.items() if url.path.rstrip("/").endswith(p)), None)
        status, body = route(params) if route else (404, {"error": {"code": 404, "message": url.path}})
        data = json.dumps(body).encode()
        self.send_response(status)
        self.send_header("Content-Type", "application/json; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def do_GET(self):
        self.answer()

    def do_POST(self):
        length = int(self.headers.get("Content-Length") or 0)
        self.answer(self.rfile.read(length).decode() if length else "")

    def log_message(self, *args):
        pass


if __name__ == "__main__":
    parser = argparse.ArgumentParser()
    parser.add_argument("--port", type=int, default=18600)
    ThreadingHTTPServer(("127.0.0.1", parser.parse_args().port), Handler).serve_forever()
