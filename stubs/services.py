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
- OpenID Connect sign-in (Keycloak, Azure AD) under .../openid/{tenant}/: authorize (GET with client_id,
  redirect_uri, response_type code, optional scope, state and login_hint, the user's e-mail or name; no hint: the
  test user openid.user@example.org) redirects back with a new code and the state; token (POST, grant_type
  authorization_code with that code, the same client_id and redirect_uri and a client_secret, or refresh_token)
  answers access_token, id_token (the user's claims signed with the client secret, HS256), refresh_token,
  expires_in, scope; userinfo (header "Authorization: Bearer <access_token>") answers the claims sub, email,
  preferred_username, name, given_name, family_name; logout redirects to post_logout_redirect_uri. A code is good
  once; an unknown code or token, or another client or redirect_uri, gets error and error_description (400/401).
- Google and Microsoft OAuth (.../oauth/google/authorize and token, .../oauth/microsoft/{tenant}/oauth2/v2.0/authorize
  and token), for the calendar, contacts and mail tokens: authorize and token as above, without id_token; the scope
  answered is the one of the token request, else the one authorized.
  Google's authorize with prompt=consent first answers its consent screen (200: what is asked, and the "approve"
  address that grants it as above); Google's refresh tokens stay good after a refresh.
- The AutoUpdater WCF service (basicHttp SOAP 1.1, POST .../autoupdater, contract IAutoUpdaterService of
  http://OBRIVIA.ObriviaServices): keeps the versions of a package installed in each site of a project as it is told
  about them (InstallApplication, UpdateNewVersion, setCurrentVersion, deleteVersion, UninstallApplication; the running
  version a call names is recorded as installed and current), answers getInstalledVersions and checkVersion (the
  latest version it knows of the package, pre-releases only when asked) from them and checkUpdateProgress with the
  outcome of its last operation; a request it cannot carry out gets a SOAP fault.
- Google People and Calendar (.../google/people/v1/..., .../google/calendar/v3/..., .../google/batch/calendar/v3; the
  settings GooglePeopleUrl and GoogleApisUrl), for the bearer tokens of the Google OAuth above whose scope names
  contacts or calendar (else 401/403): each user's contacts (GET people/me/connections and people/{id} with
  personFields; POST people:batchCreateContacts with readMask, people:batchUpdateContacts with updateMask and each
  person's current etag, people:batchDeleteContacts) and calendar (GET users/me/calendarList: the primary calendar,
  named by the user's e-mail; GET calendars/{id}/events; POST batch: a multipart/mixed body of POST, PATCH and
  DELETE .../calendars/{id}/events[/{event}] parts, answered part by part in a multipart/mixed reply), kept as sent.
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
from xml.sax.saxutils import escape
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, unquote, urlencode, urlparse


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


# OpenID Connect and OAuth 2.0 authorization codes: a code remembers the issuer, client, redirect_uri, scope and user
# it was given for; an access or refresh token the same.
OAUTH = re.compile(r"/(?P<issuer>openid/[^/]+|oauth/google|oauth/microsoft/[^/]+/oauth2/v2\.0)/"
                   r"(?P<action>authorize|token|userinfo|logout)$")
OAUTH_CODES, OAUTH_TOKENS, OAUTH_REFRESH, OAUTH_LOCK = {}, {}, {}, threading.Lock()


def oauth_user(hint):
    email = hint if "@" in hint else f"{hint}@example.org"
    local = email.split("@")[0]
    names = [n.capitalize() for n in re.split(r"[._-]+", local) if n] or [local]
    return {"sub": str(uuid.uuid5(uuid.NAMESPACE_URL, "mailto:" + email.lower())), "email": email,
            "email_verified": True, "preferred_username": local, "name": " ".join(names),
            "given_name": names[0], "family_name": names[-1] if len(names) > 1 else ""}


def oauth_error(status, error, description):
    return status, {"error": error, "error_description": description}


def oauth_authorize(issuer, first):
    redirect, client = first("redirect_uri"), first("client_id")
    if not redirect or not client:
        return oauth_error(400, "invalid_request", "client_id and redirect_uri are needed.")
    if first("response_type") != "code":
        return oauth_error(400, "unsupported_response_type", "Only response_type=code is served.")
    if issuer == "oauth/google" and first("prompt") == "consent" and first("approve") != "1":
        # Google's consent screen: what the client asks for, and the address that grants it
        asked = {k: first(k) for k in ("client_id", "redirect_uri", "response_type", "scope", "state", "login_hint",
                                       "access_type", "prompt") if first(k)}
        return 200, {"consent": asked, "approve": "authorize?" + urlencode(dict(asked, approve="1"))}
    code = uuid.uuid4().hex
    with OAUTH_LOCK:
        OAUTH_CODES[code] = {"issuer": issuer, "client_id": client, "redirect_uri": redirect, "scope": first("scope"),
                             "user": oauth_user(first("login_hint") or "openid.user@example.org")}
    query = {"code": code, "state": first("state")} if first("state") else {"code": code}
    if issuer == "oauth/google" and first("scope"):
        query["scope"] = first("scope")  # Google sends the granted scope back with the code
    return 302, {"location": redirect + ("&" if "?" in redirect else "?") + urlencode(query)}


def oauth_token(issuer, first):
    grant, client = first("grant_type"), first("client_id")
    with OAUTH_LOCK:
        if grant == "authorization_code":
            given = OAUTH_CODES.pop(first("code"), None)
        elif grant == "refresh_token":  # Google's refresh tokens stay good; the others are swapped for new ones
            given = (OAUTH_REFRESH.get if issuer == "oauth/google" else OAUTH_REFRESH.pop)(first("refresh_token"), None)
        else:
            return oauth_error(400, "unsupported_grant_type", f"grant_type {grant or '(none)'} is not served.")
    if not given or given["issuer"] != issuer:
        return oauth_error(400, "invalid_grant", "The code or refresh token is unknown, used or of another issuer.")
    if given["client_id"] != client or not first("client_secret"):
        return oauth_error(401, "invalid_client", "The client is not the one the grant was given to, or has no secret.")
    if grant == "authorization_code" and first("redirect_uri") != given["redirect_uri"]:
        return oauth_error(400, "invalid_grant", "redirect_uri is not the one the code was given for.")
    grant_now = dict(given, scope=first("scope") or given["scope"])
    kept = grant == "refresh_token" and issuer == "oauth/google"
    answer = {"access_token": uuid.uuid4().hex, "refresh_token": first("refresh_token") if kept else uuid.uuid4().hex,
              "token_type": "Bearer", "expires_in": 3600, "scope": grant_now["scope"]}
    with OAUTH_LOCK:
        OAUTH_TOKENS[answer["access_token"]] = grant_now
        OAUTH_REFRESH[answer["refresh_token"]] = grant_now
    if issuer.startswith("openid/"):
        now = int(time.time())
        claims = dict(grant_now["user"], iss=issuer, aud=client, iat=now, exp=now + 3600)
        part = lambda data: base64.urlsafe_b64encode(json.dumps(data).encode()).rstrip(b"=")
        signed = part({"alg": "HS256", "typ": "JWT"}) + b"." + part(claims)
        signature = hmac.new(first("client_secret").encode(), signed, hashlib.sha256).digest()
        answer["id_token"] = (signed + b"." + base64.urlsafe_b64encode(signature).rstrip(b"=")).decode()
    return 200, answer


def oauth(match, params, headers):
    issuer, action = match.group("issuer"), match.group("action")
    first = lambda key: params.get(key, [""])[0]
    if action == "authorize":
        return oauth_authorize(issuer, first)
    if action == "token":
        return oauth_token(issuer, first)
    if not issuer.startswith("openid/"):
        return 404, {"error": {"code": 404, "message": action}}
    if action == "logout":
        target = first("post_logout_redirect_uri")
        return (302, {"location": target}) if target else (200, {"logged_out": True})
    auth = headers.get("Authorization") or ""
    with OAUTH_LOCK:
        given = OAUTH_TOKENS.get(auth[7:].strip()) if auth.startswith("Bearer ") else None
    if not given or given["issuer"] != issuer:
        return oauth_error(401, "invalid_token", "The bearer token is unknown or of another issuer.")
    return 200, given["user"]


# The AutoUpdater WCF service (contract IAutoUpdaterService): the versions of a package installed in each site of a
# project, as it is told about them, and the outcome of its last operation (checkUpdateProgress).
AU_NS, AU_DC = "http://OBRIVIA.ObriviaServices", "http://schemas.datacontract.org/2004/07/OBRIVIA.ObriviaServices"
AU = {"sites": {}, "progress": ("eStateIdle", "eStatusFinished", 0, "Idle", None)}
AU_LOCK = threading.Lock()


class AutoUpdaterFault(Exception):
    pass


def au_key(version):
    """Sort key of a version: its numbers, then a pre-release (text after '-') before the release."""
    main, _, pre = (version or "").partition("-")
    return [int(n) if n.isdigit() else 0 for n in main.split(".")], pre == "", pre


def au_latest(package, current, prerelease):
    known = [v for (_, _, p), s in AU["sites"].items() if p == package for v in s["versions"]] + [current or "0"]
    return max((v for v in known if prerelease or "-" not in v or v == current), key=au_key)


def au_site(a, project, site, version=None, path=None):
    """The installation (project, site, package); the running version it is told about is recorded as current."""
    s = AU["sites"].setdefault((a.get(project, ""), a.get(site, ""), a.get("packageName", "")),
                               {"current": None, "versions": {}})
    if version and not s["versions"]:
        s["versions"][version], s["current"] = {"VirtualPath": a.get(path, ""), "DatabaseName": ""}, version
    return s


def au_call(op, a):
    """Runs operation op with its arguments a (texts by name); answers the result's XML (None for a void one)."""
    yes = lambda name: a.get(name, "").lower() == "true"
    if op == "checkVersion":
        return f"<a:LastVersion>{escape(au_latest(a.get('packageName', ''), a.get('currentVersion'), yes('prereleaseVersions')))}</a:LastVersion><a:ReleaseNotes i:nil=\"true\"/>"
    if op == "checkUpdateProgress":
        state, status, progress, text, error = AU["progress"]
        return (f"<a:LastError>{escape(error)}</a:LastError>" if error else "<a:LastError i:nil=\"true\"/>") + \
            f"<a:Progress>{progress}</a:Progress><a:State>{state}</a:State><a:Status>{status}</a:Status><a:StatusText>{escape(text)}</a:StatusText>"
    if op == "getInstalledVersions":
        s, running = au_site(a, "projectName", "currentSite", a.get("currentVersion"), "currentVirtualPath"), a.get("currentVersion", "")
        last = au_latest(a.get("packageName", ""), running, True)
        return "".join(f"<a:VersionInfo><a:DatabaseName>{escape(i['DatabaseName'])}</a:DatabaseName>"
                       f"<a:IsCurrent>{str(v == s['current']).lower()}</a:IsCurrent>"
                       f"<a:IsNew>{str(au_key(v) > au_key(running)).lower()}</a:IsNew>"
                       f"<a:IsOld>{str(au_key(v) < au_key(running)).lower()}</a:IsOld>"
                       f"<a:IsUpdate>{str(v == last and au_key(v) > au_key(running)).lower()}</a:IsUpdate>"
                       f"<a:ReleaseNotes i:nil=\"true\"/><a:VersionNumber>{escape(v)}</a:VersionNumber>"
                       f"<a:VirtualPath>{escape(i['VirtualPath'])}</a:VirtualPath></a:VersionInfo>"
                       for v, i in sorted(s["versions"].items(), key=lambda e: au_key(e[0]), reverse=True))
    try:
        if op == "InstallApplication":
            s, v = au_site(a, "projectNamee", "siteName"), a.get("version", "")
            if not v or (v in s["versions"] and not yes("forceInstall")):
                raise AutoUpdaterFault(f"Version '{v}' is missing or installed already.")
            s["versions"][v] = {"VirtualPath": a.get("virtualPath", ""), "DatabaseName": a.get("databaseName", "")}
            s["current"] = s["current"] or v
        elif op == "UpdateNewVersion":
            s = au_site(a, "projectName", "siteName", a.get("currentVersion"), "currentVirtualPath")
            v = a.get("newVersion") or au_latest(a.get("packageName", ""), a.get("currentVersion"), yes("prereleaseVersions"))
            if au_key(v) <= au_key(a.get("currentVersion")) and not yes("forceUpdate"):
                raise AutoUpdaterFault(f"Version '{v}' is not newer than '{a.get('currentVersion', '')}'.")
            db = s["versions"].get(s["current"], {}).get("DatabaseName", "")
            s["versions"][v], s["current"] = {"VirtualPath": a.get("currentVirtualPath", ""), "DatabaseName": db}, v
        elif op == "setCurrentVersion":
            s, v = au_site(a, "projectName", "siteName", a.get("currentVersion"), "currentVirtualPath"), a.get("newVersion", "")
            if v not in s["versions"]:
                raise AutoUpdaterFault(f"Version '{v}' is not installed.")
            s["current"] = v
        elif op == "deleteVersion":
            s, v = au_site(a, "projectName", "siteName", a.get("currentVersion"), "currentVirtualPath"), a.get("deletedVersion", "")
            if v not in s["versions"] or v in (s["current"], a.get("currentVersion")):
                raise AutoUpdaterFault(f"Version '{v}' is not installed or is the current one.")
            del s["versions"][v]
        elif op == "UninstallApplication":
            if AU["sites"].pop((a.get("projectName", ""), a.get("siteName", ""), a.get("packageName", "")), None) is None:
                raise AutoUpdaterFault("The application is not installed in that site.")
        else:
            raise AutoUpdaterFault(f"Unknown operation {op}.")
    except AutoUpdaterFault as fault:
        AU["progress"] = ("eStateFinishedError", "eStatusFinished", 100, f"{op} failed", str(fault))
        raise
    AU["progress"] = ("eStateFinishedOk", "eStatusFinished", 100, f"{op} done", None)
    return None


def autoupdater(xml):
    """One SOAP 1.1 request of the AutoUpdater contract: (HTTP status, reply envelope)."""
    call = next(iter(next(e for e in ET.fromstring(xml).iter() if e.tag.endswith("}Body"))))
    op, args = call.tag.split("}")[-1], {e.tag.split("}")[-1]: e.text or "" for e in call}
    try:
        with AU_LOCK:
            result = au_call(op, args)
    except AutoUpdaterFault as fault:
        return 500, ('<s:Envelope xmlns:s="http://schemas.xmlsoap.org/soap/envelope/"><s:Body><s:Fault>'
                     f'<faultcode>s:Client</faultcode><faultstring xml:lang="en-US">{escape(str(fault))}</faultstring>'
                     '</s:Fault></s:Body></s:Envelope>').encode()
    inner = "" if result is None else (f'<{op}Result xmlns:a="{AU_DC}" xmlns:i="http://www.w3.org/2001/XMLSchema-instance">'
                                       f'{result}</{op}Result>')
    return 200, (f'<s:Envelope xmlns:s="http://schemas.xmlsoap.org/soap/envelope/"><s:Body><{op}Response xmlns="{AU_NS}">'
                 f'{inner}</{op}Response></s:Body></s:Envelope>').encode()


# Google People and Calendar: each user's (by the e-mail of the Google token's user) contacts and events, as sent.
GOOGLE_API = re.compile(r"/google/(?P<api>people/v1|calendar/v3|batch/calendar/v3)(?:/(?P<rest>.*))?$")
GOOGLE = {"people": {}, "events": {}, "next": 0}
GOOGLE_LOCK = threading.Lock()
PERSON_FIELDS = ("addresses", "biographies", "birthdays", "emailAddresses", "genders", "names", "nicknames",
                 "occupations", "organizations", "phoneNumbers")
GOOGLE_STATUS = {400: "INVALID_ARGUMENT", 401: "UNAUTHENTICATED", 403: "PERMISSION_DENIED", 404: "NOT_FOUND"}


def google_error(status, message):
    return status, {"error": {"code": status, "message": message,
                              "status": GOOGLE_STATUS.get(status, "FAILED_PRECONDITION")}}


def google_person(person, mask):
    fields = [f for f in (mask or "").split(",") if f in person]
    return dict({"resourceName": person["resourceName"], "etag": person["etag"]}, **{f: person[f] for f in fields})


def google_people(user, method, rest, params, body):
    people = GOOGLE["people"].setdefault(user, {})
    first = lambda key: params.get(key, [""])[0]
    if method == "GET":
        if not first("personFields"):
            return google_error(400, "personFields mask is required.")
        if rest == "people/me/connections":
            found = [google_person(p, first("personFields")) for p in people.values()]
            return 200, {"connections": found, "totalPeople": len(found), "totalItems": len(found)}
        return (200, google_person(people[rest], first("personFields"))) if rest in people else google_error(404, rest)
    request = json.loads(body or "{}")
    if rest == "people:batchCreateContacts":
        contacts = request.get("contacts") or []
        if not request.get("readMask") or not contacts or \
                not all(isinstance(c.get("contactPerson"), dict) for c in contacts):
            return google_error(400, "contacts (each with contactPerson) and readMask are required.")
        created = []
        for contact in contacts:
            GOOGLE["next"] += 1
            name = f"people/c{GOOGLE['next']}"
            person = {f: v for f, v in contact["contactPerson"].items() if f in PERSON_FIELDS}
            people[name] = dict(person, resourceName=name, etag=uuid.uuid4().hex)
            created.append({"requestedResourceName": name, "httpStatusCode": 200,
                            "person": google_person(people[name], request["readMask"])})
        return 200, {"createdPeople": created}
    if rest == "people:batchUpdateContacts":
        contacts, mask = request.get("contacts") or {}, [f for f in (request.get("updateMask") or "").split(",") if f]
        if not contacts or not mask or any(f not in PERSON_FIELDS for f in mask):
            return google_error(400, "contacts and an updateMask of person fields are required.")
        for name, person in contacts.items():
            if name not in people:
                return google_error(404, name)
            if person.get("etag") != people[name]["etag"]:
                return google_error(400, f"The etag of {name} is missing or not the current one.")
        result = {}
        for name, person in contacts.items():
            for f in mask:
                people[name].pop(f, None)
                if f in person:
                    people[name][f] = person[f]
            people[name]["etag"] = uuid.uuid4().hex
            result[name] = {"httpStatusCode": 200,
                            "person": google_person(people[name], request.get("readMask") or ",".join(mask))}
        return 200, {"updateResult": result}
    if rest == "people:batchDeleteContacts":
        names = request.get("resourceNames") or []
        missing = [n for n in names if n not in people]
        if not names or missing:
            return google_error(404 if missing else 400, ", ".join(missing) or "resourceNames are required.")
        for name in names:
            del people[name]
        return 200, {}
    return google_error(404, rest)


def google_event(user, method, path, body):
    """One Calendar request (also a batch part): (status, reply) for method and path .../calendars/{id}/events[/{e}]."""
    match = re.search(r"/calendars/([^/]+)/events(?:/([^/?]+))?/?$", path)
    if not match or unquote(match.group(1)) not in (user, "primary"):
        return google_error(404, "Not Found")
    events, event_id = GOOGLE["events"].setdefault(user, {}), match.group(2)
    if method == "GET" and not event_id:
        items = sorted(events.values(), key=lambda e: json.dumps(e.get("start")))
        return 200, {"kind": "calendar#events", "summary": user, "items": items}
    if event_id and event_id not in events:
        return google_error(404, "Not Found")
    if method == "GET":
        return 200, events[event_id]
    if method == "DELETE":
        del events[event_id]
        return 204, None
    sent = {k: v for k, v in json.loads(body or "{}").items() if k not in ("id", "etag", "kind", "created", "updated",
                                                                          "htmlLink", "iCalUID")}
    now = time.strftime("%Y-%m-%dT%H:%M:%S.000Z", time.gmtime())
    if method == "PATCH":
        events[event_id].update(sent, etag=f'"{uuid.uuid4().int % 10**16}"', updated=now)
        return 200, events[event_id]
    if method != "POST" or event_id or not sent.get("start") or not sent.get("end"):
        return google_error(400, "An event needs its start and end.")
    event_id = uuid.uuid4().hex
    events[event_id] = dict(sent, kind="calendar#event", id=event_id, etag=f'"{uuid.uuid4().int % 10**16}"',
                            status=sent.get("status") or "confirmed", created=now, updated=now,
                            htmlLink=f"https://calendar.google.com/event?eid={event_id}",
                            iCalUID=f"{event_id}@google.com",
                            creator={"email": user, "self": True}, organizer={"email": user, "self": True})
    return 200, events[event_id]


def google_batch(user, headers, body):
    """The Calendar batch: each part an HTTP request, answered in a part of the same Content-ID."""
    boundary = re.search(r'boundary="?([^";]+)"?', headers.get("Content-Type") or "")
    if not boundary:
        return 400, "text/plain", b"A multipart/mixed body with its boundary is needed."
    answer = "batch_" + uuid.uuid4().hex
    out = []
    for part in body.split("--" + boundary.group(1))[1:]:
        if part.startswith("--"):
            break
        outer, _, inner = part.strip("\r\n").replace("\r\n", "\n").partition("\n\n")
        content_id = re.search(r"(?im)^Content-ID:\s*<?([^>\n]*)>?", outer)
        head, _, content = inner.partition("\n\n")
        line = (head.split("\n") or [""])[0].split()
        status, reply = (google_event(user, line[0].upper(), line[1], content) if len(line) >= 2
                         else google_error(400, "A part holds no request line."))
        text = "" if reply is None else json.dumps(reply)
        out.append(f"--{answer}\r\nContent-Type: application/http\r\nContent-ID: <response-"
                   f"{content_id.group(1) if content_id else ''}>\r\n\r\nHTTP/1.1 {status} "
                   f"{ {200: 'OK', 204: 'No Content'}.get(status, 'Error') }\r\nContent-Type: application/json; "
                   f"charset=UTF-8\r\n\r\n{text}\r\n")
    if not out:
        return 400, "text/plain", b"The batch holds no request."
    return 200, f"multipart/mixed; boundary={answer}", ("".join(out) + f"--{answer}--\r\n").encode()


def google_api(method, match, params, headers, body):
    api, rest = match.group("api"), unquote(match.group("rest") or "")
    auth = headers.get("Authorization") or ""
    with OAUTH_LOCK:
        given = OAUTH_TOKENS.get(auth[7:].strip()) if auth.startswith("Bearer ") else None
    if not given or given["issuer"] != "oauth/google":
        status, reply = google_error(401, "Request had invalid authentication credentials.")
    elif ("/auth/contacts" if api == "people/v1" else "/auth/calendar") not in (given["scope"] or ""):
        status, reply = google_error(403, "Request had insufficient authentication scopes.")
    else:
        user = given["user"]["email"]
        with GOOGLE_LOCK:
            if api == "batch/calendar/v3":
                return google_batch(user, headers, body)
            if api == "people/v1":
                status, reply = google_people(user, method, rest, params, body)
            elif rest == "users/me/calendarList" and method == "GET":
                status, reply = 200, {"kind": "calendar#calendarList", "items": [
                    {"kind": "calendar#calendarListEntry", "id": user, "summary": user, "primary": True,
                     "accessRole": "owner", "timeZone": "UTC"}]}
            else:
                status, reply = google_event(user, method, "/" + rest, body)
    return status, "application/json; charset=UTF-8", b"" if reply is None else json.dumps(reply).encode()


class Handler(BaseHTTPRequestHandler):
    def answer(self, extra=""):
        url = urlparse(self.path)
        params = parse_qs(url.query)
        for key, values in parse_qs(extra).items():
            params.setdefault(key, []).extend(values)
        route = next((r for p, r in ROUTES.items() if url.path.rstrip("/").endswith(p)), None)
        match = POWERBI.search(url.path.rstrip("/"))
        sign_in = OAUTH.search(url.path.rstrip("/"))
        if match:
            status, body = powerbi(match, self.headers)
        elif sign_in:
            status, body = oauth(sign_in, params, self.headers)
        else:
            status, body = route(params) if route else (404, {"error": {"code": 404, "message": url.path}})
        if status == 302:
            self.send_response(302)
            self.send_header("Location", body["location"])
            self.send_header("Content-Length", "0")
            self.end_headers()
            return
        data = json.dumps(body).encode()
        self.send_response(status)
        self.send_header("Content-Type", "application/json; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def google(self, body=""):
        url = urlparse(self.path)
        status, ctype, data = google_api(self.command, GOOGLE_API.search(url.path.rstrip("/")), parse_qs(url.query),
                                         self.headers, body)
        self.send_response(status)
        self.send_header("Content-Type", ctype)
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def do_GET(self):
        if GOOGLE_API.search(urlparse(self.path).path.rstrip("/")):
            return self.google()
        self.answer()

    def do_POST(self):
        length = int(self.headers.get("Content-Length") or 0)
        body = self.rfile.read(length).decode() if length else ""
        path = urlparse(self.path).path.rstrip("/")
        if GOOGLE_API.search(path):
            return self.google(body)
        if path.endswith("/AhoraPushServiceFCM.svc") or path.endswith("/autoupdater"):
            status, data = (200, soap_reply(send_message_fcm(body))) if path.endswith(".svc") else autoupdater(body)
            self.send_response(status)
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
