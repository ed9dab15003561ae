#!/usr/bin/env python3
"""Stand-in for the outside HTTP services that the program calls, on 127.0.0.1 only; the settings
(elvavelConfig.json) point the program at it. Each answer is worked out from the request.

- Google Translate v2 (GET or POST .../language/translate/v2 with key, q (repeated) and target):
  each text comes back marked with the target language, "<target>: <text>". No key: 403.
- The licence server (GET .../license/ probe; POST .../license/register, contact, validate, refresh): refuses
  every request with 403 and issues no licence.
- Power BI workspace collections (.../v1.0/collections/{collection}/workspaces/{workspace}/reports/{report}, GET,
  and .../GenerateToken, POST), header "Authorization: AppKey <key>": the report (id, name, embedUrl built from the
  three ids) and an embed token, the claims signed with the key (HMAC-SHA256). No key: 403; a report id that is
  not a GUID: 404.
- SMS gateway (POST .../sms/send with to and text, the setting SmsServiceUrl): keeps the message and answers its
  id, number and count of 160-character parts; a number that is not 6 to 15 digits (with an optional +): 400.
  GET .../sms/messages (optionally with to) lists the kept messages.
- The FCM push WCF service (basicHttp SOAP 1.1, POST .../AhoraPushServiceFCM.svc, action SendMessageFCM): each
  message is kept as a JSON file in the push folder (--push-dir, /tmp/push-sink), one per device token; a message
  without the app's push token or without device tokens is refused with ErrorMsg in the reply.
"""
import argparse
import base64
import hashlib
import hmac
import json
import re
import time
import uuid
import threading
import os
import xml.etree.ElementTree as ET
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


def licence_refused(params):
    return 403, {"error": {"code": 403, "message": "The licence server stand-in issues no licence."}}


# The licence server of AppAccessors.LicenseManager (010): the probe and the four requests, always refused.
ROUTES = {"/language/translate/v2": translate, "/license": licence_refused, "/license/register": licence_refused,
          "/license/contact": licence_refused, "/license/validate": licence_refused,
          "/license/refresh": licence_refused}

POWERBI = re.compile(r"/v1\.0/collections/([^/]+)/workspaces/([^/]+)/reports/([^/]+)(/GenerateToken)?$", re.I)


def powerbi(match, headers):
    auth = headers.get("Authorization") or ""
    if not auth.startswith("AppKey ") or not auth[7:].strip():
        return 403, {"error": {"code": "Forbidden", "message": "An access key is required."}}
    collection, workspace, report, token = match.groups()
    try:
        report = str(uuid.UUID(report))
    except ValueError:
        return 404, {"error": {"code": "ItemNotFound", "message": f"No report {report}."}}
    if not token:
        return 200, {"id": report, "name": f"Report {report[:8]}",
                     "embedUrl": f"https://embedded.powerbi.com/appTokenReportEmbed?reportId={report}"
                                 f"&workspaceCollection={collection}&workspaceId={workspace}"}
    claims = {"ver": "0.2.0", "wcn": collection, "wid": workspace, "rid": report, "exp": int(time.time()) + 3600}
    payload = base64.urlsafe_b64encode(json.dumps(claims).encode()).rstrip(b"=")
    signature = base64.urlsafe_b64encode(hmac.new(auth[7:].strip().encode(), payload, hashlib.sha256).digest()).rstrip(b"=")
    return 200, {"token": (payload + b"." + signature).decode(), "expiration": claims["exp"]}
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


ROUTES.update({"/sms/send": sms_send, "/sms/messages": sms_messages})

PUSH = {"dir": "/tmp/push-sink"}
PUSH_FIELDS = ("sPlatform", "sNotId", "sTitle", "sMessage", "sJavaFunction", "sCausesSync", "sPushToken", "sExpiryTime",
               "sAllUsers")


def send_message_fcm(xml):
    """SendMessageFCM: keeps the message once per device token; returns the ErrorMsg (None when sent)."""
    call = next(e for e in ET.fromstring(xml).iter() if e.tag.endswith("}SendMessageFCM"))
    values = {e.tag.split("}")[-1]: e for e in call}
    message = {f: (values[f].text or "") if f in values else "" for f in PUSH_FIELDS}
    tokens = [t.text for t in values["sToken"]] if "sToken" in values else []
    if not message["sPushToken"]:
        return "The app's push token is missing"
    if not tokens or any(not t for t in tokens):
        return "A device token is missing"
    os.makedirs(PUSH["dir"], exist_ok=True)
    for token in tokens:
        with open(os.path.join(PUSH["dir"], uuid.uuid4().hex + ".json"), "w") as f:
            json.dump(dict(message, sToken=token), f)
    return None


def soap_reply(error):
    result = "<a:ErrorMsg i:nil=\"true\"/>" if error is None else f"<a:ErrorMsg>{error}</a:ErrorMsg>"
    return ('<s:Envelope xmlns:s="http://schemas.xmlsoap.org/soap/envelope/"><s:Body>'
            '<SendMessageFCMResponse xmlns="http://tempuri.org/"><SendMessageFCMResult '
            'xmlns:a="http://schemas.datacontract.org/2004/07/AhoraPushServiceFCM" '
            'xmlns:i="http://www.w3.org/2001/XMLSchema-instance">' + result +
            '</SendMessageFCMResult></SendMessageFCMResponse></s:Body></s:Envelope>').encode()


class Handler(BaseHTTPRequestHandler):
    def answer(self, extra=""):
        url = urlparse(self.path)
        params = parse_qs(url.query)
        for key, values in parse_qs(extra).items():
            params.setdefault(key, []).extend(values)
        route = next((r for p, r in ROUTES.items() if url.path.rstrip("/").endswith(p)), None)
        match = POWERBI.search(url.path.rstrip("/"))
        if match:
            status, body = powerbi(match, self.headers)
        else:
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
        body = self.rfile.read(length).decode() if length else ""
        if urlparse(self.path).path.endswith("/AhoraPushServiceFCM.svc"):
            data = soap_reply(send_message_fcm(body))
            self.send_response(200)
            self.send_header("Content-Type", "text/xml; charset=utf-8")
            self.send_header("Content-Length", str(len(data)))
            self.end_headers()
            self.wfile.write(data)
            return
        self.answer(body)

    def log_message(self, *args):
        pass


if __name__ == "__main__":
    parser = argparse.ArgumentParser()
    parser.add_argument("--port", type=int, default=18600)
    parser.add_argument("--push-dir", default="/tmp/push-sink")
    args = parser.parse_args()
    PUSH["dir"] = args.push_dir
    ThreadingHTTPServer(("127.0.0.1", args.port), Handler).serve_forever()
