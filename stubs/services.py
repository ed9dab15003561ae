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
- The cloud drive of the document manager: OAuth as above under .../oauth/drive/ (authorize, token), and GET
  .../drive/v1/account (header "Authorization: Bearer <access_token>" of that OAuth) answers the account (id, name,
  email) of the token's user; another token: 401.
  Google's authorize with prompt=consent first answers its consent screen (200: what is asked, and the "approve"
  address that grants it as above); Google's refresh tokens stay good after a refresh.
- The AutoUpdater WCF service (basicHttp SOAP 1.1, POST .../autoupdater, contract IAutoUpdaterService of
  http://OBRIVIA.ObriviaServices): keeps the versions of a package installed in each site of a project as it is told
  about them (InstallApplication, UpdateNewVersion, setCurrentVersion, deleteVersion, UninstallApplication; the running
  version a call names is recorded as installed and current), answers getInstalledVersions and checkVersion (the
  latest version it knows of the package, pre-releases only when asked) from them and checkUpdateProgress with the
  outcome of its last operation; a request it cannot carry out gets a SOAP fault.
- SendinBlue API v3 under .../sendinblue/v3/ (the setting SendinBlue_Sync_ApiUrl), header "api-key: xkeysib-...",
  one account per key (another key: 401): contacts (GET with limit, offset, sort, modifiedSince; POST creates, or
  with updateEnabled updates, an e-mail's contact; GET/DELETE contacts/{email or id}), lists (GET contacts/lists and
  contacts/folders/{id}/lists with their subscriber counts; POST; GET/PUT/DELETE contacts/lists/{id}; POST
  .../{id}/contacts/add and /remove by ids, emails or all), contact attributes (GET contacts/attributes; POST
  contacts/attributes/{category}/{name}, only defined normal attributes are kept on contacts), senders (GET, POST),
  templates (GET smtp/templates with templateStatus; POST), email campaigns (GET emailCampaigns with status and type;
  POST; GET/PUT/DELETE emailCampaigns/{id}, the GET with statistics; PUT .../status; POST .../sendNow, which sends to
  the contacts of its lists not in its exclusion lists nor blacklisted, once; POST .../sendReport of a sent
  campaign), transactional mail (POST smtp/email keeps each mail and answers its messageId; GET smtp/emails by email
  or messageId). A campaign's sender must be one of the account's senders; lists, templates and campaigns named must
  exist; a missing or bad field gets {"code", "message"} with 400, an unknown id 404.
- The MailChimp Marketing API v3 (.../mailchimp/{dc}/3.0/, the setting MailChimpApiUrl): lists, members, templates,
  campaigns with their content and actions, reports and the API root, kept per key; see the MailChimp section below.
- Azure Blob storage under .../blob/{account} (the setting AzureCOGBlobHost): PUT .../{container}/{blob} (x-ms-blob-type
  BlockBlob) keeps the blob, 201; GET (HEAD) .../{container}/{blob} answers it (its properties); DELETE removes it, 202;
  GET .../{container}?restype=container&comp=list lists the blobs of a container and GET ...?comp=list the containers
  (XML). Each request is signed with Shared Key (the account key, --storage-key) and an x-ms-date within 15 minutes, or
  a GET with a read service SAS (sr=b or c, sig) in force; else 403 AuthenticationFailed. Unknown blob: 404.
- Azure Form Recognizer under .../formrecognizer/{v2.0|v2.1|v2.1-preview.N}/, header Ocp-Apim-Subscription-Key (none:
  401): POST layout/analyze, prebuilt/invoice/analyze and custom/models/{id}/analyze (also .../asyncBatchAnalyze) with
  {"source": a SAS URL of the blob stand-in} read the PDF there (text lines shown by its pages) and answer 202 with
  Operation-Location; GET .../analyzeResults/{id} answers "running" once, then "succeeded" with the analyzeResult
  (readResults; for an invoice the InvoiceId, InvoiceDate, InvoiceTotal... of its "Label: value" lines; for a custom
  model the fields of the model's keys). POST custom/models {"source", "sourceFilter", "useLabelFile"} trains a model
  on the PDFs there (its keys: the labels of their lines), 201 with Location; GET custom/models lists the models of the
  subscription key, GET (DELETE) custom/models/{id} answers (removes) one. A body that is not JSON: 400; a source that
  can't be read or is not a PDF: 400; an unknown model: 404.
- Microsoft identity platform, besides the above: token with grant_type client_credentials (client_id and
  client_secret) answers an application token; authorize with prompt=consent answers a consent page (200) whose link
  carries a new code and the state back to redirect_uri.
- Microsoft Graph (.../graph/{version}/..., header Authorization with a token of the Microsoft token route, with or
  without "Bearer "), kept per user: me/contacts (GET, with $top, $skip and $count=true: @odata.count, and
  @odata.nextLink while more remain; POST), me/contacts/$count (the number as text), me/contacts/{id} (GET, PATCH,
  DELETE), me/calendar/events and me/events (GET, POST), me/calendar/events/{id} (GET, PATCH, DELETE); $batch (POST,
  at most 20 requests, each run as above, answered by id with status and body); applications/{id} (GET, PATCH merging
  the JSON sent, e.g. web.redirectUris; an application token only). An unknown token: 401; an unknown id: 404.
- Google People and Calendar (.../google/people/v1/..., .../google/calendar/v3/..., .../google/batch/calendar/v3; the
  settings GooglePeopleUrl and GoogleApisUrl), for the bearer tokens of the Google OAuth above whose scope names
  contacts or calendar (else 401/403): each user's contacts (GET people/me/connections and people/{id} with
  personFields; POST people:batchCreateContacts with readMask, people:batchUpdateContacts with updateMask and each
  person's current etag, people:batchDeleteContacts) and calendar (GET users/me/calendarList: the primary calendar,
  named by the user's e-mail; GET calendars/{id}/events; POST batch: a multipart/mixed body of POST, PATCH and
  DELETE .../calendars/{id}/events[/{event}] parts, answered part by part in a multipart/mixed reply), kept as sent.
- RSS feeds (.../rss/{name}, a module's Path): POST keeps an item (title, link, description), GET answers the feed as
  RSS 2.0 built from the kept items, newest first.
- The users' IMAP mail servers (imap.py beside this file, started with it on --imap-port, 127.0.0.1:18643), whose
  XOAUTH2 sign-ins take the access tokens of the Google and Microsoft OAuth routes above.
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

import imap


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
OAUTH = re.compile(r"/(?P<issuer>openid/[^/]+|oauth/google|oauth/drive|oauth/microsoft/[^/]+/oauth2/v2\.0)/"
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
    if first("prompt") == "consent" and issuer.startswith("oauth/microsoft/"):  # the consent page, its link the grant
        accept = escape(redirect + ("&" if "?" in redirect else "?") + urlencode(query), {'"': "&quot;"})
        return 200, (f"<html><body><p>{escape(client)} asks for {escape(first('scope'))}</p>"
                     f"<a href=\"{accept}\">Accept</a></body></html>")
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
        elif grant == "client_credentials" and issuer.startswith("oauth/microsoft/") and client and first("client_secret"):
            given = {"issuer": issuer, "client_id": client, "redirect_uri": "", "scope": first("scope"), "user": None}
        else:
            return oauth_error(400, "unsupported_grant_type", f"grant_type {grant or '(none)'} is not served.")
    if not given or given["issuer"] != issuer:
        return oauth_error(400, "invalid_grant", "The code or refresh token is unknown, used or of another issuer.")
    if given["user"] is None:  # client credentials: an application token, without refresh token
        answer = {"access_token": uuid.uuid4().hex, "token_type": "Bearer", "expires_in": 3600, "scope": given["scope"]}
        with OAUTH_LOCK:
            OAUTH_TOKENS[answer["access_token"]] = given
        return 200, answer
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


# The cloud drive of the document manager (010 DocumentManager.GetDriveAccount/GetDriveToken): its OAuth routes are
# .../oauth/drive/authorize and token above; .../drive/v1/account answers the account of a bearer token of them.
DRIVE_ACCOUNT = re.compile(r"/drive/v1/account$")


def drive_account(headers):
    auth = headers.get("Authorization") or ""
    with OAUTH_LOCK:
        given = OAUTH_TOKENS.get(auth[7:].strip()) if auth.startswith("Bearer ") else None
    if not given or given["issuer"] != "oauth/drive":
        return oauth_error(401, "invalid_token", "The bearer token is unknown or not of the drive.")
    user = given["user"]
    return 200, {"id": user["sub"], "name": user["name"], "email": user["email"], "scope": given["scope"]}


def imap_token_user(token):
    """The e-mail address that a Google or Microsoft access token was issued to (the IMAP stand-in's XOAUTH2), or None."""
    with OAUTH_LOCK:
        given = OAUTH_TOKENS.get(token)
    return given["user"]["email"] if given and given["user"] and given["issuer"].startswith("oauth/") else None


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

# SendinBlue API v3 (.../sendinblue/v3/..., the setting SendinBlue_Sync_ApiUrl): one account per api-key header
# ("xkeysib-..."), keeping its contacts, lists, attributes, senders, templates, campaigns and transactional mails.
from urllib.parse import unquote_plus  # noqa: E402 (a contact's e-mail address in the path)

SENDINBLUE = re.compile(r"/sendinblue/v3(/.*)?$")
SIB, SIB_LOCK = {}, threading.Lock()
SIB_EMAIL = re.compile(r"[^@\s]+@[^@\s]+\.[^@\s]+")
SIB_ATTRIBUTE_TYPES = {"normal": ("text", "date", "float", "boolean"), "transactional": ("id", "text", "float"),
                       "category": ("category",), "calculated": ("",), "global": ("",)}
SIB_STATUSES = ("suspended", "archive", "darchive", "sent", "queued", "replicate", "replicateTemplate", "draft")
SIB_STATS = ("uniqueClicks", "clickers", "complaints", "delivered", "sent", "softBounces", "hardBounces", "uniqueViews",
             "unsubscriptions", "viewed")


class SibError(Exception):
    def __init__(self, status, code, message):
        super().__init__(message)
        self.status, self.code = status, code


def sib_now():
    return time.strftime("%Y-%m-%dT%H:%M:%S.000Z", time.gmtime())


def sib_new(account, kind, item):
    account["ids"][kind] = account["ids"].get(kind, 0) + 1
    item = dict(item, id=account["ids"][kind], createdAt=sib_now(), modifiedAt=sib_now())
    account[kind][item["id"]] = item
    return item


def sib_find(account, kind, key, what):
    item = account[kind].get(int(key)) if str(key).isdigit() else None
    if item is None:
        raise SibError(404, "document_not_found", f"{what} does not exist")
    return item


def sib_email(value, what):
    if not isinstance(value, str) or not SIB_EMAIL.fullmatch(value):
        raise SibError(400, "invalid_parameter", f"{what} is not a valid email")
    return value.lower()


def sib_page(items, params, name, limit=50):
    first = lambda key, default: params.get(key, [default])[0]
    try:
        size, start = int(first("limit", limit)), int(first("offset", 0))
    except ValueError:
        raise SibError(400, "invalid_parameter", "limit and offset are numbers")
    if first("sort", "desc") == "desc":
        items = items[::-1]
    return {name: items[start:start + size], "count": len(items)}


def sib_contact(account, key):
    key = unquote_plus(key)
    found = [c for c in account["contacts"].values() if c["email"] == key.lower() or str(c["id"]) == key]
    if not found:
        raise SibError(404, "document_not_found", "Contact does not exist")
    return found[0]


def sib_list_view(account, item):
    members = [c for c in account["contacts"].values() if item["id"] in c["listIds"]]
    blacklisted = sum(1 for c in members if c["emailBlacklisted"])
    return dict(item, totalSubscribers=len(members) - blacklisted, totalBlacklisted=blacklisted,
                uniqueSubscribers=len(members))


def sib_lists(account, ids):
    ids = [int(i) for i in ids or []]
    missing = [i for i in ids if i not in account["lists"]]
    if missing:
        raise SibError(400, "invalid_parameter", f"List ID does not exist: {missing}")
    return ids


def sib_contacts_save(account, data):
    email = sib_email(data.get("email"), "email")
    known = [c for c in account["contacts"].values() if c["email"] == email]
    lists, unlink = sib_lists(account, data.get("listIds")), sib_lists(account, data.get("unlinkListIds"))
    names = {a["name"] for a in account["attributes"].values() if a["category"] == "normal"}
    attributes = {k.upper(): v for k, v in (data.get("attributes") or {}).items() if k.upper() in names}
    if known and not data.get("updateEnabled"):
        raise SibError(400, "duplicate_parameter", "Contact already exist")
    contact = known[0] if known else sib_new(account, "contacts", {"email": email, "listIds": [], "attributes": {}})
    contact["attributes"].update(attributes)
    contact["listIds"] = sorted((set(contact["listIds"]) | set(lists)) - set(unlink))
    contact.update(emailBlacklisted=bool(data.get("emailBlacklisted")), smsBlacklisted=bool(data.get("smsBlacklisted")),
                   smtpBlacklistSender=data.get("smtpBlacklistSender") or [], modifiedAt=sib_now())
    return (204, None) if known else (201, {"id": contact["id"]})


def sib_members(account, item, data, add):
    if data.get("all") and not add:
        chosen = [c for c in account["contacts"].values() if item["id"] in c["listIds"]]
    elif data.get("ids") or data.get("emails"):
        keys = [str(i) for i in data.get("ids") or []] or [str(e).lower() for e in data["emails"]]
        chosen = [c for c in account["contacts"].values() if str(c["id"]) in keys or c["email"] in keys]
    else:
        raise SibError(400, "missing_parameter", "ids, emails or all is required")
    for c in chosen:
        c["listIds"] = sorted(set(c["listIds"]) | {item["id"]}) if add else [i for i in c["listIds"] if i != item["id"]]
    done = [c["email"] if data.get("emails") else c["id"] for c in chosen]
    failed = [k for k in (data.get("emails") or data.get("ids") or []) if (k.lower() if data.get("emails") else k) not in done]
    return 201, {"contacts": {"success": done, "failure": failed, "total": len(done)}}


def sib_attribute(account, category, name, data):
    types = SIB_ATTRIBUTE_TYPES.get(category)
    name = unquote_plus(name or "").upper()
    kind = data.get("type") or ("category" if category == "category" else types and types[0])
    if types is None or not name or kind not in types:
        raise SibError(400, "invalid_parameter", "Attribute category, name or type is invalid")
    if category == "category" and not data.get("enumeration") or category in ("calculated", "global") and not data.get("value"):
        raise SibError(400, "missing_parameter", "enumeration or value is required for this category")
    if any(a["name"] == name for a in account["attributes"].values()):
        raise SibError(400, "duplicate_parameter", "Attribute name already exists")
    sib_new(account, "attributes", {"name": name, "category": category, "type": kind or None,
                                    "enumeration": data.get("enumeration") or [], "calculatedValue": data.get("value")})
    return 201, None


def sib_sender_of(account, sender):
    sender = sender or {}
    known = [s for s in account["senders"].values() if s["id"] == sender.get("id") or s["email"] == (sender.get("email") or "").lower()]
    if not known:
        raise SibError(400, "invalid_parameter", "Sender is invalid / inactive")
    return {"id": known[0]["id"], "name": sender.get("name") or known[0]["name"], "email": known[0]["email"]}


def sib_campaign_fields(account, campaign, data):
    for key in ("tag", "name", "htmlContent", "htmlUrl", "scheduledAt", "subject", "replyTo", "toField", "attachmentUrl",
                "inlineImageActivation", "mirrorActive", "recurring", "footer", "header", "utmCampaign", "params",
                "sendAtBestTime", "abTesting", "subjectA", "subjectB", "splitRule", "winnerCriteria", "winnerDelay",
                "ipWarmupEnable", "initialQuota", "increaseRate", "templateId"):
        if key in data:
            campaign[key] = data[key]
    if "sender" in data:
        campaign["sender"] = sib_sender_of(account, data["sender"])
    if "recipients" in data:
        recipients = data["recipients"] or {}
        campaign["recipients"] = {"lists": sib_lists(account, recipients.get("listIds")),
                                  "exclusionLists": sib_lists(account, recipients.get("exclusionListIds"))}
    if campaign.get("templateId"):
        template = sib_find(account, "templates", campaign["templateId"], "Template")
        campaign.setdefault("htmlContent", template["htmlContent"])
    if not campaign.get("name") or not campaign.get("sender"):
        raise SibError(400, "missing_parameter", "name and sender are required")
    if not (campaign.get("htmlContent") or campaign.get("htmlUrl")):
        raise SibError(400, "missing_parameter", "htmlContent, htmlUrl or templateId is required")
    if campaign.get("abTesting"):
        if not (campaign.get("subjectA") and campaign.get("subjectB") and 1 <= int(campaign.get("splitRule") or 0) <= 50
                and campaign.get("winnerCriteria") in ("open", "click") and 1 <= int(campaign.get("winnerDelay") or 0) <= 168):
            raise SibError(400, "invalid_parameter", "subjectA, subjectB, splitRule 1-50, winnerCriteria and winnerDelay 1-168 are required for A/B testing")
    elif not campaign.get("subject"):
        raise SibError(400, "missing_parameter", "subject is required")
    if campaign.get("ipWarmupEnable") and int(campaign.get("initialQuota") or 0) <= 0:
        raise SibError(400, "invalid_parameter", "initialQuota is required for IP warm-up")
    campaign["status"] = "queued" if campaign.get("scheduledAt") and campaign["status"] == "draft" else campaign["status"]
    campaign["modifiedAt"] = sib_now()


def sib_campaign_view(account, campaign):
    view = {k: v for k, v in campaign.items() if k not in ("stats", "listStats", "recipientEmails")}
    return dict(view, statistics={"globalStats": campaign["stats"], "campaignStats": campaign["listStats"]})


def sib_send_now(account, campaign):
    if campaign["status"] in ("sent", "archive", "inProcess"):
        raise SibError(400, "not_permitted", "Campaign is already sent or archived")
    lists, excluded = campaign["recipients"]["lists"], set(campaign["recipients"]["exclusionLists"])
    if not lists:
        raise SibError(400, "missing_parameter", "Campaign has no recipients")
    reached = [c for c in account["contacts"].values() if set(c["listIds"]) & set(lists)
               and not set(c["listIds"]) & excluded and not c["emailBlacklisted"]]
    campaign["stats"] = dict(campaign["stats"], sent=len(reached), delivered=len(reached))
    campaign["listStats"] = [dict({k: 0 for k in SIB_STATS}, listId=i,
                                  sent=sum(1 for c in reached if i in c["listIds"]),
                                  delivered=sum(1 for c in reached if i in c["listIds"])) for i in lists]
    campaign.update(status="sent", sentDate=sib_now(), recipientEmails=[c["email"] for c in reached])
    return 204, None


def sib_transactional(account, data):
    template = sib_find(account, "templates", data["templateId"], "Template") if data.get("templateId") else None
    sender = data.get("sender") or (template and template["sender"])
    subject = data.get("subject") or (template and template["subject"])
    if not sender or not subject or not (data.get("htmlContent") or data.get("textContent") or template):
        raise SibError(400, "missing_parameter", "sender, subject and htmlContent, textContent or templateId are required")
    sib_email(sender.get("email"), "sender.email")
    versions = data.get("messageVersions") or [{}]
    ids = []
    for version in versions:
        mail = {key: version.get(key, data.get(key)) for key in ("to", "cc", "bcc", "replyTo", "params", "subject")}
        if not mail["to"]:
            raise SibError(400, "missing_parameter", "to is required")
        recipients = [(kind, sib_email(r.get("email"), kind)) for kind in ("to", "cc", "bcc") for r in mail[kind] or []]
        ids.append(f"<{uuid.uuid4().hex}@smtp-relay.mailin.fr>")
        account["emails"].append({"messageId": ids[-1], "recipients": recipients, "subject": mail["subject"] or subject,
                                  "from": sender["email"], "templateId": data.get("templateId"),
                                  "tags": data.get("tags") or [], "date": sib_now()})
    return 201, ({"messageIds": ids} if data.get("messageVersions") else {"messageId": ids[0]})


def sib_emails(account, params):
    first = lambda key: params.get(key, [None])[0]
    found = [{"email": email, "kind": kind, "subject": m["subject"], "messageId": m["messageId"], "uuid": m["messageId"],
              "from": m["from"], "templateId": m["templateId"], "tags": m["tags"], "date": m["date"]}
             for m in account["emails"] for kind, email in m["recipients"]
             if (first("email") in (None, email)) and (first("messageId") in (None, m["messageId"]))]
    return 200, {"count": len(found), "transactionalEmails": found}


def sib_route(account, method, path, params, data):
    parts = [p for p in path.split("/") if p]
    route = "/".join(p if not p.isdigit() else "{id}" for p in parts)
    item = lambda kind, what: sib_find(account, kind, next(p for p in parts if p.isdigit()), what)
    if route == "contacts":
        if method == "POST":
            return sib_contacts_save(account, data)
        since = params.get("modifiedSince", [""])[0]
        found = [c for c in account["contacts"].values() if c["modifiedAt"] >= since]
        return 200, sib_page(found, params, "contacts")
    if len(parts) == 2 and parts[0] == "contacts" and parts[1] not in ("lists", "attributes", "folders"):
        contact = sib_contact(account, parts[1])
        if method == "DELETE":
            del account["contacts"][contact["id"]]
            return 204, None
        return 200, contact
    if route == "contacts/lists":
        if method == "POST":
            if not data.get("name") or not isinstance(data.get("folderId"), int) or data["folderId"] <= 0:
                raise SibError(400, "invalid_parameter", "name and a folderId above 0 are required")
            return 201, {"id": sib_new(account, "lists", {"name": data["name"], "folderId": data["folderId"]})["id"]}
        return 200, sib_page([sib_list_view(account, l) for l in account["lists"].values()], params, "lists", 10)
    if route == "contacts/folders/{id}/lists":
        folder = int(parts[2])
        found = [sib_list_view(account, l) for l in account["lists"].values() if l["folderId"] == folder]
        return 200, sib_page(found, params, "lists", 10)
    if route == "contacts/lists/{id}":
        found = item("lists", "List")
        if method == "DELETE":
            del account["lists"][found["id"]]
            for c in account["contacts"].values():
                c["listIds"] = [i for i in c["listIds"] if i != found["id"]]
            return 204, None
        if method == "PUT":
            if not data.get("name") and not data.get("folderId"):
                raise SibError(400, "missing_parameter", "name or folderId is required")
            found.update({k: data[k] for k in ("name", "folderId") if data.get(k)}, modifiedAt=sib_now())
            return 204, None
        return 200, sib_list_view(account, found)
    if route in ("contacts/lists/{id}/contacts/add", "contacts/lists/{id}/contacts/remove"):
        return sib_members(account, item("lists", "List"), data, parts[-1] == "add")
    if route == "contacts/attributes":
        return 200, {"attributes": list(account["attributes"].values())}
    if len(parts) == 4 and parts[:2] == ["contacts", "attributes"] and method == "POST":
        return sib_attribute(account, parts[2], parts[3], data)
    if route == "senders":
        if method == "POST":
            email = sib_email(data.get("email"), "email")
            if not data.get("name") or any(s["email"] == email for s in account["senders"].values()):
                raise SibError(400, "invalid_parameter", "name is required and email must be new")
            sender = sib_new(account, "senders", {"name": data["name"], "email": email, "active": True, "ips": data.get("ips") or []})
            return 201, {"id": sender["id"], "spfError": False, "dkimError": False}
        return 200, {"senders": list(account["senders"].values())}
    if route == "smtp/templates":
        if method == "POST":
            if not data.get("templateName") or not data.get("subject") or not data.get("htmlContent"):
                raise SibError(400, "missing_parameter", "templateName, subject and htmlContent are required")
            fields = {"name": data["templateName"], "subject": data["subject"], "htmlContent": data["htmlContent"],
                      "sender": sib_sender_of(account, data.get("sender")), "isActive": bool(data.get("isActive")),
                      "tag": data.get("tag") or "", "replyTo": data.get("replyTo") or "", "toField": data.get("toField") or "",
                      "testSent": False}
            return 201, {"id": sib_new(account, "templates", fields)["id"]}
        status = params.get("templateStatus", [None])[0]
        found = [t for t in account["templates"].values() if status is None or str(t["isActive"]).lower() == status.lower()]
        return 200, sib_page(found, params, "templates")
    if route == "smtp/email" and method == "POST":
        return sib_transactional(account, data)
    if route == "smtp/emails":
        return sib_emails(account, params)
    if route == "emailCampaigns":
        if method == "POST":
            campaign = {"type": "classic", "status": "draft", "testSent": False, "sentDate": None, "recipients": {"lists": [], "exclusionLists": []},
                        "stats": {k: 0 for k in SIB_STATS}, "listStats": [], "reports": []}
            sib_campaign_fields(account, campaign, data)
            return 201, {"id": sib_new(account, "campaigns", campaign)["id"]}
        first = lambda key: params.get(key, [None])[0]
        found = [sib_campaign_view(account, c) for c in account["campaigns"].values()
                 if first("status") in (None, c["status"]) and first("type") in (None, c["type"])]
        return 200, sib_page(found, params, "campaigns")
    if route.startswith("emailCampaigns/{id}"):
        campaign = item("campaigns", "Campaign")
        action = parts[2] if len(parts) > 2 else ""
        if action == "" and method == "GET":
            return 200, sib_campaign_view(account, campaign)
        if action == "" and method == "DELETE":
            del account["campaigns"][campaign["id"]]
            return 204, None
        if action == "" and method == "PUT":
            if campaign["status"] in ("sent", "archive"):
                raise SibError(400, "not_permitted", "Campaign is already sent or archived")
            changed = dict(campaign)
            sib_campaign_fields(account, changed, data)
            campaign.update(changed)
            return 204, None
        if action == "status" and method == "PUT":
            if data.get("status") not in SIB_STATUSES:
                raise SibError(400, "invalid_parameter", f"status must be one of {', '.join(SIB_STATUSES)}")
            campaign.update(status=data["status"], modifiedAt=sib_now())
            return 204, None
        if action == "sendNow" and method == "POST":
            return sib_send_now(account, campaign)
        if action == "sendReport" and method == "POST":
            email = data.get("email") or {}
            if campaign["status"] != "sent" or not email.get("to") or not email.get("body"):
                raise SibError(400, "invalid_parameter", "a sent campaign and email.to and email.body are required")
            campaign["reports"].append({"to": [sib_email(t, "email.to") for t in email["to"]], "body": email["body"],
                                        "language": data.get("language") or "fr"})
            return 204, None
    raise SibError(404 if method == "GET" else 405, "method_not_allowed" if method != "GET" else "document_not_found", f"{method} {path}")


def sendinblue(method, path, params, body, headers):
    key = (headers.get("api-key") or "").strip()
    if not key.startswith("xkeysib-"):
        return 401, {"code": "unauthorized", "message": "Key not found"}
    try:
        data = json.loads(body) if body.strip() and method in ("POST", "PUT") else {}
        if not isinstance(data, dict):
            raise ValueError
    except ValueError:
        return 400, {"code": "bad_request", "message": "The body is not a JSON object"}
    with SIB_LOCK:
        account = SIB.setdefault(key, {"ids": {}, "contacts": {}, "lists": {}, "attributes": {}, "senders": {},
                                       "templates": {}, "campaigns": {}, "emails": []})
        try:
            return sib_route(account, method, path or "/", params, data)
        except SibError as e:
            return e.status, {"code": e.code, "message": str(e)}
        except (TypeError, ValueError, AttributeError) as e:
            return 400, {"code": "invalid_parameter", "message": str(e)}



# Microsoft Graph: contacts and events per user (the sub of the token's user), applications by id.
GRAPH = re.compile(r"/graph/(?:v1\.0|beta)(?P<path>/.*)$")
GRAPH_DATA, GRAPH_APPS, GRAPH_LOCK = {}, {}, threading.Lock()
GRAPH_KINDS = {"me/contacts": "contacts", "me/calendar/events": "events", "me/events": "events"}


def graph_error(status, code, message):
    return status, {"error": {"code": code, "message": message}}


def graph_call(grant, method, path, query, body):
    """One Graph request of the token's grant; path without the version, query as parse_qs gives it."""
    path = path.strip("/")
    first = lambda key, default="": query.get(key, [default])[0]
    app = re.fullmatch(r"applications/([^/]+)", path)
    if app:
        if grant["user"] is not None:
            return graph_error(403, "Authorization_RequestDenied", "An application token is needed.")
        found = GRAPH_APPS.setdefault(app.group(1), {"id": app.group(1), "appId": grant["client_id"],
                                                      "web": {"redirectUris": []}})
        if method == "GET":
            return 200, found
        if method != "PATCH" or not isinstance(body, dict):
            return graph_error(400, "BadRequest", "PATCH with a JSON object is needed.")
        for key, value in body.items():
            found[key] = dict(found.get(key) or {}, **value) if isinstance(value, dict) else value
        return 204, None
    if grant["user"] is None:
        return graph_error(403, "Authorization_RequestDenied", "A user's token is needed for me/.")
    count = path.endswith("/$count")
    kind_path, _, item = path[:-7].partition("?") if count else (path, "", "")
    kind = GRAPH_KINDS.get(kind_path)
    if kind is None and "/" in path:
        kind_path, _, item = path.rpartition("/")
        kind = GRAPH_KINDS.get(kind_path)
    if kind is None:
        return graph_error(404, "ResourceNotFound", f"No resource {path}.")
    items = GRAPH_DATA.setdefault((grant["user"]["sub"], kind), {})
    if count:
        return 200, str(len(items))
    if item:
        if item not in items:
            return graph_error(404, "ErrorItemNotFound", f"No item {item}.")
        if method == "DELETE":
            del items[item]
            return 204, None
        if method == "PATCH" and isinstance(body, dict):
            items[item].update({k: v for k, v in body.items() if k != "id"})
        elif method != "GET":
            return graph_error(405, "MethodNotAllowed", method)
        return 200, items[item]
    if method == "POST":
        if not isinstance(body, dict):
            return graph_error(400, "BadRequest", "A JSON object is needed.")
        new = dict(body, id=uuid.uuid4().hex, createdDateTime=time.strftime("%Y-%m-%dT%H:%M:%SZ", time.gmtime()))
        items[new["id"]] = new
        return 201, new
    if method != "GET":
        return graph_error(405, "MethodNotAllowed", method)
    try:
        top, skip = int(first("$top", "10")), int(first("$skip", "0"))
    except ValueError:
        return graph_error(400, "BadRequest", "$top and $skip are numbers.")
    values = list(items.values())
    answer = {"value": values[skip:skip + top]}
    if first("$count") == "true":
        answer["@odata.count"] = len(values)
    if skip + top < len(values):
        answer["@odata.nextLink"] = f"/{kind_path}?" + urlencode({"$top": top, "$skip": skip + top})
    return 200, answer


def graph(match, method, query, headers, text):
    auth = (headers.get("Authorization") or "").strip()
    token = auth[7:].strip() if auth.startswith("Bearer ") else auth
    with OAUTH_LOCK:
        grant = OAUTH_TOKENS.get(token)
    if not grant or not grant["issuer"].startswith("oauth/microsoft/"):
        return graph_error(401, "InvalidAuthenticationToken", "The access token is unknown.")
    try:
        body = json.loads(text) if text.strip() else None
    except ValueError:
        return graph_error(400, "BadRequest", "The body is not JSON.")
    path = match.group("path")
    with GRAPH_LOCK:
        if path.rstrip("/") != "/$batch":
            return graph_call(grant, method, path, query, body)
        requests = (body or {}).get("requests") if isinstance(body, dict) else None
        if not requests or len(requests) > 20:
            return graph_error(400, "BadRequest", "A batch holds 1 to 20 requests.")
        responses = []
        for r in requests:
            url = urlparse(r.get("url", ""))
            status, answer = graph_call(grant, r.get("method", "GET").upper(), url.path, parse_qs(url.query), r.get("body"))
            responses.append({"id": r.get("id"), "status": status, "body": answer})
        return 200, {"responses": responses}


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
        sib = SENDINBLUE.search(url.path.rstrip("/"))
        office = GRAPH.search(url.path)
        if DRIVE_ACCOUNT.search(url.path.rstrip("/")):
            status, body = drive_account(self.headers)
        elif office:
            status, body = graph(office, self.command, parse_qs(url.query), self.headers, extra)
        elif match:
            status, body = powerbi(match, self.headers)
        elif sign_in:
            status, body = oauth(sign_in, params, self.headers)
        elif sib:
            status, body = sendinblue(self.command, sib.group(1), parse_qs(url.query), extra, self.headers)
        else:
            status, body = route(params) if route else (404, {"error": {"code": 404, "message": url.path}})
        if status == 302:
            self.send_response(302)
            self.send_header("Location", body["location"])
            self.send_header("Content-Length", "0")
            self.end_headers()
            return
        text = isinstance(body, str)
        data = b"" if body is None else body.encode() if text else json.dumps(body).encode()
        self.send_response(status)
        self.send_header("Content-Type", ("text/html" if body.startswith("<") else "text/plain") + "; charset=utf-8"
                         if text else "application/json; charset=utf-8")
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

    do_PUT = do_DELETE = do_PATCH = do_POST

    def log_message(self, *args):
        pass



# --- MailChimp Marketing API v3 (for 004's ElvavelMailChimp through the MailChimp.Net stand-in of stubs/MailChimp/) ---
# Under .../mailchimp/{dc}/3.0/, the setting MailChimpApiUrl. The key is the password of Basic authentication: 32 hex
# characters, '-', the datacenter of the URL; any other key gets 401. Each key is an account of its own, which keeps
# what it is sent: lists and their members (PUT on the MD5 of the lower-case address), templates, campaigns with their
# content and actions (send: "sending", then "sent" after a minute; cancel-send while sending; schedule on a future
# quarter hour; unschedule: "paused"; test mails kept in "_tests"; replicate), and reports of the sent campaigns.
import datetime

MAILCHIMP = re.compile(r"/mailchimp/([a-z]+[0-9]+)/3\.0(/.*)?$")
MC_KEY = re.compile(r"^[0-9a-f]{32}-([a-z]+[0-9]+)$")
MC_ACCOUNTS, MC_LOCK = {}, threading.Lock()


def mc_error(status, title, detail, errors=None):
    body = {"type": "https://mailchimp.com/developer/marketing/docs/errors/", "title": title, "status": status,
            "detail": detail, "instance": str(uuid.uuid4())}
    if errors:
        body["errors"] = [{"field": f, "message": m} for f, m in errors]
    return status, body


def mc_now():
    return time.strftime("%Y-%m-%dT%H:%M:%S+00:00", time.gmtime())


def mc_missing(body, fields):
    errors = []
    for field in fields:
        value = body
        for part in field.split("."):
            value = value.get(part) if isinstance(value, dict) else None
        if value in (None, ""):
            errors.append((field, "This value should not be blank."))
    return errors


def mc_member(account, list_id, m):
    address = m.get("merge_fields", {}).get("ADDRESS") or ""
    return {"id": hashlib.md5(m["email_address"].lower().encode()).hexdigest(), "email_address": m["email_address"],
            "status": m["status"], "language": m.get("language") or "", "vip": bool(m.get("vip")), "list_id": list_id,
            "merge_fields": {"FNAME": m["merge_fields"].get("FNAME") or "", "LNAME": m["merge_fields"].get("LNAME") or "",
                             "ADDRESS": address}}


def mc_campaign(c):
    if c["status"] == "sending" and time.time() - c["_sending_since"] > 60:
        c["status"] = "sent"
    return {k: v for k, v in c.items() if not k.startswith("_sending")}


def mc_report(c):
    return {"id": c["id"], "campaign_title": c["settings"].get("title", ""), "emails_sent": c["emails_sent"],
            "abuse_reports": 0, "unsubscribed": 0, "send_time": c["send_time"],
            "opens": {"opens_total": 0, "unique_opens": 0, "open_rate": 0.0, "last_open": ""},
            "clicks": {"clicks_total": 0, "unique_clicks": 0, "click_rate": 0.0, "last_click": ""},
            "facebook_likes": {"recipient_likes": 0, "unique_likes": 0, "facebook_likes": 0}}


def mc_schedule_time(value):
    try:
        when = datetime.datetime.fromisoformat(str(value).replace("Z", "+00:00"))
    except ValueError:
        return None
    if when.tzinfo is None or when.minute % 15 or when.second or when <= datetime.datetime.now(datetime.timezone.utc):
        return None
    return when


def mailchimp(method, path, query, body, headers):
    match = MAILCHIMP.search(path)
    dc, rest = match.group(1), [p for p in (match.group(2) or "").split("/") if p]
    auth = headers.get("Authorization") or ""
    try:
        key = base64.b64decode(auth[6:]).decode().split(":", 1)[1] if auth.startswith("Basic ") else ""
    except Exception:
        key = ""
    key_match = MC_KEY.match(key)
    if not key_match or key_match.group(1) != dc:
        return mc_error(401, "API Key Invalid", "Your API key may be invalid, or you've attempted to access the wrong datacenter.")
    with MC_LOCK:
        a = MC_ACCOUNTS.setdefault(key, {"lists": {}, "members": {}, "templates": {}, "campaigns": {}, "next": 1})
        return mc_route(a, key, method, rest, query, body)


def mc_route(a, key, method, rest, query, body):
    count = int((query.get("count") or ["10"])[0])
    if not rest:
        return 200, {"account_id": key[:12], "account_name": "Account " + key[:6], "email": "owner@example.org"}
    kind, ident, sub = rest[0], rest[1] if len(rest) > 1 else None, rest[2:]
    if kind == "lists" and ident and sub[:1] == ["members"]:
        if ident not in a["lists"]:
            return mc_error(404, "Resource Not Found", "The requested resource could not be found.")
        members = a["members"].setdefault(ident, {})
        if method == "GET" and len(sub) == 1:
            return 200, {"members": [mc_member(a, ident, m) for m in list(members.values())[:count]], "list_id": ident,
                         "total_items": len(members)}
        hashed = sub[1] if len(sub) > 1 else ""
        if method == "PUT":
            address = (body.get("email_address") or "").strip()
            if not re.match(r"^[^@\s]+@[^@\s]+\.[^@\s]+$", address) or hashlib.md5(address.lower().encode()).hexdigest() != hashed:
                return mc_error(400, "Invalid Resource", "Please provide a valid email address.", [("email_address", "Invalid address.")])
            old = members.get(hashed)
            status = body.get("status") or (old or {}).get("status") or body.get("status_if_new")
            if status not in ("subscribed", "unsubscribed", "cleaned", "pending", "transactional"):
                return mc_error(400, "Invalid Resource", "The resource submitted could not be validated.", [("status", "Invalid status.")])
            members[hashed] = {"email_address": address, "status": status, "language": body.get("language"),
                               "vip": body.get("vip"), "merge_fields": dict(body.get("merge_fields") or {})}
            a["lists"][ident]["stats"]["member_count"] = len(members)
            return 200, mc_member(a, ident, members[hashed])
        if method == "DELETE":
            if members.pop(hashed, None) is None:
                return mc_error(404, "Resource Not Found", "The requested resource could not be found.")
            a["lists"][ident]["stats"]["member_count"] = len(members)
            return 204, None
    if kind == "lists":
        if method == "GET" and not ident:
            return 200, {"lists": list(a["lists"].values())[:count], "total_items": len(a["lists"])}
        if method in ("POST", "PATCH"):
            current = a["lists"].get(ident) if ident else None
            if ident and current is None:
                return mc_error(404, "Resource Not Found", "The requested resource could not be found.")
            merged = {**(current or {}), **{k: v for k, v in body.items() if k not in ("id", "web_id", "stats", "date_created")}}
            errors = mc_missing(merged, ["name", "contact.company", "contact.address1", "contact.city", "contact.state",
                                         "contact.zip", "contact.country", "permission_reminder", "campaign_defaults.from_name",
                                         "campaign_defaults.from_email", "campaign_defaults.subject", "campaign_defaults.language"])
            if errors:
                return mc_error(400, "Invalid Resource", "The resource submitted could not be validated.", errors)
            if not current:
                a["next"] += 1
                merged.update(id=uuid.uuid4().hex[:10], web_id=a["next"], date_created=mc_now(),
                              stats={"member_count": 0, "campaign_count": 0}, visibility=merged.get("visibility") or "pub")
            a["lists"][merged["id"]] = merged
            return 200, merged
        if method == "DELETE" and ident in a["lists"]:
            a["lists"].pop(ident)
            a["members"].pop(ident, None)
            return 204, None
        return mc_error(404, "Resource Not Found", "The requested resource could not be found.")
    if kind == "templates":
        if method == "GET" and not ident:
            return 200, {"templates": list(a["templates"].values())[:count], "total_items": len(a["templates"])}
        template = a["templates"].get(int(ident)) if ident and ident.isdigit() else None
        if method == "POST" and not ident:
            errors = mc_missing(body, ["name", "html"])
            if errors:
                return mc_error(400, "Invalid Resource", "The resource submitted could not be validated.", errors)
            a["next"] += 1
            template = {"id": a["next"], "type": "user", "name": body["name"], "drag_and_drop": False, "responsive": False,
                        "category": "", "date_created": mc_now(), "created_by": "Account " + key[:6], "active": True,
                        "folder_id": body.get("folder_id") or "", "thumbnail": "", "_html": body["html"],
                        "share_url": f"https://us1.campaign-archive.com/?u={key[:8]}&id={a['next']}"}
            a["templates"][template["id"]] = template
            return 200, template
        if template is None:
            return mc_error(404, "Resource Not Found", "The requested resource could not be found.")
        if method == "PATCH":
            template.update({k: v for k, v in (("name", body.get("name")), ("folder_id", body.get("folder_id")),
                                               ("_html", body.get("html"))) if v is not None})
            return 200, template
        if method == "DELETE":
            a["templates"].pop(template["id"])
            return 204, None
    if kind == "campaigns":
        if method == "GET" and not ident:
            return 200, {"campaigns": [mc_campaign(c) for c in list(a["campaigns"].values())[:count]],
                         "total_items": len(a["campaigns"])}
        if method == "POST" and not ident:
            return mc_save_campaign(a, None, body)
        c = a["campaigns"].get(ident)
        if c is None:
            return mc_error(404, "Resource Not Found", "The requested resource could not be found.")
        if method == "GET" and not sub:
            return 200, mc_campaign(c)
        if method == "PATCH" and not sub:
            return mc_save_campaign(a, c, body)
        if method == "DELETE" and not sub:
            a["campaigns"].pop(ident)
            return 204, None
        if method == "PUT" and sub == ["content"]:
            c["_content"] = {"plain_text": body.get("plain_text") or "", "html": body.get("html") or ""}
            c["content_type"] = "html"
            return 200, c["_content"]
        if method == "POST" and sub[:1] == ["actions"] and len(sub) == 2:
            return mc_action(a, mc_campaign(c) and c, sub[1], body)
    if kind == "reports":
        sent = [c for c in a["campaigns"].values() if mc_campaign(c)["status"] in ("sending", "sent", "canceled")]
        if not ident:
            return 200, {"reports": [mc_report(c) for c in sent[:count]], "total_items": len(sent)}
        c = next((c for c in sent if c["id"] == ident), None)
        if c is None:
            return mc_error(404, "Resource Not Found", "The requested resource could not be found.")
        if not sub:
            return 200, mc_report(c)
        if sub == ["sent-to"]:
            return 200, {"sent_to": [{"email_address": m, "status": "sent", "open_count": 0, "last_open": "",
                                      "campaign_id": c["id"], "list_id": c["recipients"]["list_id"]} for m in c["_sent_to"]],
                         "campaign_id": c["id"], "total_items": len(c["_sent_to"])}
        if sub == ["open-details"]:
            return 200, {"members": [], "campaign_id": c["id"], "total_items": 0}
        if sub[:1] == ["click-details"]:
            return 200, ({"urls_clicked": [], "campaign_id": c["id"], "total_items": 0} if len(sub) == 1
                         else {"members": [], "campaign_id": c["id"], "total_items": 0})
    return mc_error(404, "Resource Not Found", "The requested resource could not be found.")


def mc_save_campaign(a, c, body):
    if c is not None and c["status"] not in ("save", "paused"):
        return mc_error(400, "Bad Request", "This campaign cannot be changed after it is scheduled or sent.")
    merged = json.loads(json.dumps(c or {"settings": {}, "recipients": {}}))
    for part in ("settings", "recipients"):
        merged[part].update(body.get(part) or {})
    merged["type"] = body.get("type") or merged.get("type")
    if merged["type"] not in ("regular", "plaintext", "absplit", "rss", "variate"):
        return mc_error(400, "Invalid Resource", "The resource submitted could not be validated.", [("type", "Invalid campaign type.")])
    list_id = merged["recipients"].get("list_id")
    if list_id and list_id not in a["lists"]:
        return mc_error(400, "Invalid Resource", "The resource submitted could not be validated.",
                        [("recipients.list_id", "The list does not exist.")])
    if c is None:
        a["next"] += 1
        merged.update(id=uuid.uuid4().hex[:10], web_id=a["next"], create_time=mc_now(), status="save", emails_sent=0,
                      send_time="", content_type="template" if merged["settings"].get("template_id") else "html",
                      _tests=[], _sent_to=[])
    a["campaigns"][merged["id"]] = merged
    return 200, mc_campaign(merged)


def mc_action(a, c, action, body):
    status = c["status"]
    if action == "replicate":
        copy = json.loads(json.dumps(c))
        a["next"] += 1
        copy.update(id=uuid.uuid4().hex[:10], web_id=a["next"], create_time=mc_now(), status="save", emails_sent=0,
                    send_time="", _tests=[], _sent_to=[])
        copy["settings"]["title"] = (c["settings"].get("title") or "") + " (copy)"
        a["campaigns"][copy["id"]] = copy
        return 200, mc_campaign(copy)
    if action == "test":
        emails, kind = body.get("test_emails") or [], body.get("send_type")
        if not emails or kind not in ("html", "plaintext"):
            return mc_error(400, "Invalid Resource", "The resource submitted could not be validated.",
                            [("test_emails" if not emails else "send_type", "This value is not valid.")])
        c["_tests"].append({"test_emails": emails, "send_type": kind, "sent_at": mc_now()})
        return 204, None
    if action == "send":
        missing = mc_missing(c, ["recipients.list_id", "settings.subject_line", "settings.from_name", "settings.reply_to"])
        if status not in ("save", "paused") or missing:
            return mc_error(400, "Bad Request", "Your Campaign is not ready to send.", missing)
        members = a["members"].get(c["recipients"]["list_id"], {}).values()
        wanted = {str(x.get("value")).lower() for x in (c["recipients"].get("segment_opts") or {}).get("conditions") or []}
        sent_to = [m["email_address"] for m in members if m["status"] == "subscribed"
                   and (not wanted or m["email_address"].lower() in wanted)]
        c.update(status="sending", _sending_since=time.time(), send_time=mc_now(), emails_sent=len(sent_to), _sent_to=sent_to)
        return 204, None
    if action == "cancel-send":
        if status != "sending":
            return mc_error(400, "Bad Request", "This campaign is not being sent and cannot be canceled.")
        c["status"] = "canceled"
        return 204, None
    if action == "schedule":
        when = mc_schedule_time(body.get("schedule_time"))
        if status not in ("save", "paused") or when is None:
            return mc_error(400, "Bad Request", "The campaign cannot be scheduled for that time: it must be in the future, on the quarter hour.")
        c.update(status="schedule", send_time=when.strftime("%Y-%m-%dT%H:%M:%S+00:00"))
        return 204, None
    if action == "unschedule":
        if status != "schedule":
            return mc_error(400, "Bad Request", "This campaign is not scheduled.")
        c.update(status="paused", send_time="")
        return 204, None
    return mc_error(404, "Resource Not Found", "The requested resource could not be found.")


def mc_handler(old, method):
    def handle(self):
        url = urlparse(self.path)
        if not MAILCHIMP.search(url.path.rstrip("/")):
            return old(self) if old else self.send_error(405)
        length = int(self.headers.get("Content-Length") or 0)
        raw = self.rfile.read(length).decode() if length else ""
        try:
            body = json.loads(raw) if raw.strip() else {}
        except ValueError:
            body = None
        status, answer = (mc_error(400, "JSON Parse Error", "We encountered an unspecified JSON parsing error.")
                          if not isinstance(body, dict) else
                          mailchimp(method, url.path.rstrip("/"), parse_qs(url.query), body, self.headers))
        data = b"" if answer is None else json.dumps(answer).encode()
        self.send_response(status)
        self.send_header("Content-Type", "application/problem+json" if status >= 400 else "application/json; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)
    return handle


for _method in ("GET", "POST", "PUT", "PATCH", "DELETE"):
    setattr(Handler, "do_" + _method, mc_handler(getattr(Handler, "do_" + _method, None), _method))
# Azure Blob storage (REST, Shared Key and service SAS) and Azure Form Recognizer (v2.0, v2.1), for 004's FormRecognizer.
# Blobs by (account, container, name); analyses (their operation ids) and custom models (by subscription key).
import email.utils
import zlib
from urllib.parse import unquote

AZURE = {"key": "dGVzdC1zdG9yYWdlLWtleQ==", "blobs": {}, "operations": {}, "models": {}}
AZURE_LOCK = threading.Lock()
BLOB = re.compile(r"/blob/(?P<account>[^/]+)(?:/(?P<container>[^/]+)(?:/(?P<blob>.+))?)?$")
FORMS = re.compile(r"/formrecognizer/(?P<version>v2\.0|v2\.1(?:-preview\.\d+)?)/(?P<route>.+)$")
INVOICE_FIELDS = {"invoice": "InvoiceId", "invoice no": "InvoiceId", "invoice number": "InvoiceId", "invoice id": "InvoiceId",
                  "date": "InvoiceDate", "invoice date": "InvoiceDate", "due date": "DueDate", "vendor": "VendorName",
                  "customer": "CustomerName", "subtotal": "SubTotal", "tax": "TotalTax", "total": "InvoiceTotal"}


def blob_error(status, code, message):
    return status, {"Content-Type": "application/xml"}, (f'<?xml version="1.0" encoding="utf-8"?><Error><Code>{code}</Code>'
                                                         f'<Message>{escape(message)}</Message></Error>').encode()


def blob_shared_key(handler, method, raw_path, query, length):
    """None when the Authorization header is the Shared Key signature of this request with the account key, else why not."""
    auth = re.fullmatch(r"SharedKey ([^:]+):(.+)", handler.headers.get("Authorization") or "")
    if not auth or auth.group(1) != raw_path.split("/")[2]:
        return "No Shared Key of this account."
    try:
        sent = email.utils.parsedate_to_datetime(handler.headers.get("x-ms-date") or "")
    except (TypeError, ValueError):
        sent = None
    if sent is None or abs(time.time() - sent.timestamp()) > 900:
        return "x-ms-date is missing, or more than 15 minutes from now."
    h = lambda name: handler.headers.get(name) or ""
    ms = sorted((k.lower(), v.strip()) for k, v in handler.headers.items() if k.lower().startswith("x-ms-"))
    resource = raw_path[len("/blob"):] + "".join(f"\n{k.lower()}:{','.join(sorted(v))}" for k, v in sorted(parse_qs(query).items()))
    text = "\n".join([method, h("Content-Encoding"), h("Content-Language"), str(length or ""), h("Content-MD5"), h("Content-Type"),
                      h("Date"), h("If-Modified-Since"), h("If-Match"), h("If-None-Match"), h("If-Unmodified-Since"), h("Range")]
                     + [f"{k}:{v}" for k, v in ms] + [resource])
    signed = base64.b64encode(hmac.new(base64.b64decode(AZURE["key"]), text.encode(), hashlib.sha256).digest()).decode()
    return None if hmac.compare_digest(signed, auth.group(2)) else "The signature is not the one of the request (string to sign: %r)." % text


def blob_sas(params, account, container, blob):
    """None when params are a service SAS with read permission, in force now, signed with the account key for the blob
    (sr=b) or its container (sr=c), else why not."""
    first = lambda key: params.get(key, [""])[0]
    sr = first("sr")
    if sr not in ("b", "c") or not first("sig") or (sr == "b" and not blob):
        return "No signed resource (sr) or signature (sig)."
    text = "\n".join([first("sp"), first("st"), first("se"), f"/blob/{account}/{container}" + (f"/{blob}" if sr == "b" else ""),
                      first("si"), first("sip"), first("spr"), first("sv"), sr, first("sst"), first("rscc"), first("rscd"),
                      first("rsce"), first("rscl"), first("rsct")])
    signed = base64.b64encode(hmac.new(base64.b64decode(AZURE["key"]), text.encode(), hashlib.sha256).digest()).decode()
    now = time.strftime("%Y-%m-%dT%H:%M:%SZ", time.gmtime())
    if not hmac.compare_digest(signed, first("sig")):
        return "The SAS signature does not match."
    if "r" not in first("sp") or not (first("st") or now) <= now <= first("se"):
        return "The SAS grants no read now."
    return None


def blob_call(handler, method, url, body):
    """Put, get (or its properties), delete a blob; list the blobs of a container or the containers of the account."""
    raw = url.path.rstrip("/")
    m = BLOB.match(raw)
    params = parse_qs(url.query)
    account, container = m.group("account"), m.group("container")
    blob = unquote(m.group("blob") or "")
    why = blob_sas(params, account, container, blob) if "sig" in params and method in ("GET", "HEAD") else \
        blob_shared_key(handler, method, raw, url.query, len(body))
    if why:
        return blob_error(403, "AuthenticationFailed", why)
    with AZURE_LOCK:
        blobs = AZURE["blobs"]
        if method == "GET" and params.get("comp") == ["list"] and not container:
            names = sorted({c for (a, c, _) in blobs if a == account})
            return 200, {"Content-Type": "application/xml"}, (
                f'<?xml version="1.0" encoding="utf-8"?><EnumerationResults ServiceEndpoint="/blob/{account}"><Containers>'
                + "".join(f"<Container><Name>{escape(c)}</Name></Container>" for c in names) + "</Containers></EnumerationResults>").encode()
        if method == "GET" and params.get("comp") == ["list"] and params.get("restype") == ["container"] and not blob:
            kept = sorted((n, b) for (a, c, n), b in blobs.items() if a == account and c == container)
            if not kept:
                return blob_error(404, "ContainerNotFound", f"The container {container} holds no blob.")
            return 200, {"Content-Type": "application/xml"}, (
                f'<?xml version="1.0" encoding="utf-8"?><EnumerationResults ServiceEndpoint="/blob/{account}" '
                f'ContainerName="{escape(container)}"><Blobs>' + "".join(
                    f"<Blob><Name>{escape(n)}</Name><Properties><Last-Modified>{b['modified']}</Last-Modified>"
                    f"<Content-Length>{len(b['data'])}</Content-Length><Content-Type>{escape(b['type'])}</Content-Type>"
                    f"<BlobType>BlockBlob</BlobType></Properties></Blob>" for n, b in kept) + "</Blobs><NextMarker/></EnumerationResults>").encode()
        if not container or not blob:
            return blob_error(400, "InvalidUri", "A blob is named by account, container and blob.")
        key = (account, container, blob)
        if method == "PUT":
            if handler.headers.get("x-ms-blob-type") != "BlockBlob":
                return blob_error(400, "MissingRequiredHeader", "x-ms-blob-type BlockBlob is needed.")
            blobs[key] = {"data": body, "type": handler.headers.get("Content-Type") or "application/octet-stream",
                          "modified": email.utils.formatdate(usegmt=True)}
            return 201, {"ETag": '"%s"' % hashlib.md5(body).hexdigest(), "Last-Modified": blobs[key]["modified"]}, b""
        if key not in blobs:
            return blob_error(404, "BlobNotFound", f"No blob {blob} in {container}.")
        if method == "DELETE":
            del blobs[key]
            return 202, {}, b""
        b = blobs[key]
        return 200, {"Content-Type": b["type"], "Last-Modified": b["modified"], "x-ms-blob-type": "BlockBlob"}, b["data"]


def forms_read(data):
    """The pages of a PDF, each the list of its text lines (the strings its content streams show with Tj or TJ, a stream
    a page); None for what is not a PDF."""
    if not data.startswith(b"%PDF-"):
        return None
    pages = []
    for head, raw in re.findall(rb"<<((?:[^<>]|<<[^<>]*>>)*)>>\s*stream\r?\n(.*?)\r?\nendstream", data, re.S):
        if b"/FlateDecode" in head:
            try:
                raw = zlib.decompress(raw)
            except zlib.error:
                continue
        shown = re.findall(rb"\(((?:\\.|[^\\)])*)\)\s*Tj|\[((?:\\.|[^\\\]])*)\]\s*TJ", raw)
        text = lambda s: re.sub(rb"\\([()\\])", rb"\1", s).decode("latin-1")
        lines = [text(tj) if tj else "".join(text(p) for p in re.findall(rb"\(((?:\\.|[^\\)])*)\)", arr)) for tj, arr in shown]
        if lines:
            pages.append(lines)
    count = len(re.findall(rb"/Type\s*/Page(?!s)", data))
    return pages + [[] for _ in range(count - len(pages))] or [[]]


def forms_field(text, page):
    value = text.split(":", 1)[1].strip() if ":" in text else ""
    try:
        return {"type": "number", "valueNumber": float(value.replace(",", "")), "text": value, "page": page, "confidence": 1.0}
    except ValueError:
        return {"type": "string", "valueString": value, "text": value, "page": page, "confidence": 1.0}


def forms_source(url):
    """The document behind a SAS URL of this storage stand-in: (bytes, None), or (None, why not)."""
    parsed = urlparse(url or "")
    m = BLOB.search(parsed.path)
    if not m or not m.group("blob"):
        return None, "The source is not a blob URL of this storage."
    blob = unquote(m.group("blob"))
    why = blob_sas(parse_qs(parsed.query), m.group("account"), m.group("container"), blob)
    kept = AZURE["blobs"].get((m.group("account"), m.group("container"), blob))
    return (None, why) if why else ((kept["data"], None) if kept else (None, f"No blob {blob}."))


def forms_analyze(kind, data, model=None):
    """The analyzeResult of a document read as layout, prebuilt invoice or by a custom model."""
    pages = forms_read(data)
    result = {"version": "2.1.0", "readResults": [{"page": n, "angle": 0, "width": 8.5, "height": 11, "unit": "inch", "lines": [
        {"text": t, "boundingBox": [1, 1 + 0.3 * i, 1 + 0.1 * len(t), 1 + 0.3 * i, 1 + 0.1 * len(t), 1.2 + 0.3 * i, 1, 1.2 + 0.3 * i],
         "words": [{"text": w, "confidence": 1.0} for w in t.split()]} for i, t in enumerate(lines)]}
        for n, lines in enumerate(pages, 1)], "pageResults": [{"page": n, "tables": []} for n in range(1, len(pages) + 1)]}
    labelled = [(t.split(":", 1)[0].strip(), t, n) for n, lines in enumerate(pages, 1) for t in lines if ":" in t]
    if kind == "invoice":
        fields = {INVOICE_FIELDS[k.lower()]: forms_field(t, n) for k, t, n in reversed(labelled) if k.lower() in INVOICE_FIELDS}
        result["documentResults"] = [{"docType": "prebuilt:invoice", "pageRange": [1, len(pages)], "fields": fields}]
    elif kind == "custom":
        found = {k: forms_field(t, n) for k, t, n in reversed(labelled)}
        result["documentResults"] = [{"docType": "custom:" + model["modelInfo"]["modelId"], "modelId": model["modelInfo"]["modelId"],
                                      "pageRange": [1, len(pages)], "fields": {k: found.get(k) for k in model["keys"]["clusters"]["0"]}}]
    return result


def forms_train(key, request, base):
    """A custom model learnt from the PDFs behind the source SAS URL (a blob, or a container filtered by prefix): its keys
    are the labels ("Label: value") of their lines."""
    parsed = urlparse(request.get("source") if isinstance(request.get("source"), str) else "")
    m = BLOB.search(parsed.path)
    params, docs, errors = parse_qs(parsed.query), [], []
    if not m or not m.group("container"):
        return 400, {}, {"error": {"code": "InvalidArgument", "message": "source is not a container or blob URL of this storage."}}
    account, container, blob = m.group("account"), m.group("container"), unquote(m.group("blob") or "")
    why = blob_sas(params, account, container, blob)
    prefix = blob or (request.get("sourceFilter") or {}).get("prefix") or ""
    names = sorted(n for (a, c, n) in AZURE["blobs"] if (a, c) == (account, container) and n.startswith(prefix)) if not why else []
    labels = set()
    for name in names:
        pages = forms_read(AZURE["blobs"][(account, container, name)]["data"])
        if pages is None:
            docs.append({"documentName": name, "pages": 0, "status": "failed", "errors": [{"code": "2014", "message": "Not a PDF."}]})
            continue
        labels.update(t.split(":", 1)[0].strip() for lines in pages for t in lines if ":" in t)
        docs.append({"documentName": name, "pages": len(pages), "status": "succeeded", "errors": []})
    if why or not labels:
        errors.append({"code": "2001", "message": why or "No document of the source has a labelled line."})
    model_id, now = str(uuid.uuid4()), time.strftime("%Y-%m-%dT%H:%M:%SZ", time.gmtime())
    AZURE["models"].setdefault(key, {})[model_id] = {
        "modelInfo": {"modelId": model_id, "status": "invalid" if errors else "ready", "createdDateTime": now, "lastUpdatedDateTime": now},
        "keys": {"clusters": {"0": sorted(labels)}}, "polled": 0,
        "trainResult": {"trainingDocuments": docs, "errors": errors, "useLabelFile": str(request.get("useLabelFile")).lower() == "true"}}
    return 201, {"Location": f"{base}/custom/models/{model_id}"}, {}


def forms_call(handler, method, url, body):
    """The Form Recognizer routes of one request: (status, headers, JSON body)."""
    m = FORMS.search(url.path.rstrip("/"))
    version, route = m.group("version"), m.group("route")
    key = handler.headers.get("Ocp-Apim-Subscription-Key") or ""
    if not key:
        return 401, {}, {"error": {"code": "401", "message": "Access denied: a subscription key is needed."}}
    base = f"http://{handler.headers.get('Host')}{url.path[:url.path.index('/formrecognizer/')]}/formrecognizer/{version}"
    models = AZURE["models"].setdefault(key, {})
    with AZURE_LOCK:
        if method == "GET" and route == "custom/models":
            infos = [mo["modelInfo"] for mo in models.values()]
            return 200, {}, {"summary": {"count": len(infos), "limit": 5000, "lastUpdatedDateTime": max(
                [i["lastUpdatedDateTime"] for i in infos] or [""])}, "modelList": infos, "nextLink": ""}
        got = re.fullmatch(r"custom/models/([^/]+)", route)
        if got and method in ("GET", "DELETE"):
            model = models.get(got.group(1)) if method == "GET" else models.pop(got.group(1), None)
            if not model:
                return 404, {}, {"error": {"code": "1022", "message": f"Model with 'id={got.group(1)}' not found."}}
            if method == "DELETE":
                return 204, {}, None
            model["polled"] += 1
            info = dict(model["modelInfo"], status="creating") if model["polled"] == 1 and model["modelInfo"]["status"] == "ready" else model["modelInfo"]
            return 200, {}, {"modelInfo": info, "keys": model["keys"], "trainResult": model["trainResult"]}
        op = AZURE["operations"].get(route.rsplit("/", 1)[-1]) if "/analyzeResults/" in route and method == "GET" else None
        if op and op["key"] == key:
            op["polled"] += 1
            status = "running" if op["polled"] == 1 else "succeeded"
            answer = {"status": status, "createdDateTime": op["created"], "lastUpdatedDateTime": op["created"]}
            return 200, {}, dict(answer, analyzeResult=op["result"]) if status == "succeeded" else answer
        if method != "POST":
            return 404, {}, {"error": {"code": "404", "message": f"No {method} {route}."}}
        try:
            request = json.loads(body or b"{}")
        except ValueError:
            return 400, {}, {"error": {"code": "BadArgument", "message": "The request body is not JSON."}}
        if route == "custom/models":
            return forms_train(key, request, base)
        got = re.fullmatch(r"(layout|prebuilt/invoice|custom/models/([^/]+))/(analyze|asyncBatchAnalyze)", route)
        if not got:
            return 404, {}, {"error": {"code": "404", "message": f"No route {route}."}}
        model = models.get(got.group(2)) if got.group(2) else None
        if got.group(2) and (not model or model["modelInfo"]["status"] != "ready"):
            return 404, {}, {"error": {"code": "1022", "message": f"Model with 'id={got.group(2)}' not found or not ready."}}
        data, why = forms_source(request.get("source"))
        if data is None or forms_read(data) is None:
            return 400, {}, {"error": {"code": "FailedToDownloadImage" if data is None else "InvalidImage",
                                       "message": why or "The document is not a PDF."}}
        kind = "custom" if model else got.group(1).split("/")[-1]
        op_id = str(uuid.uuid4())
        AZURE["operations"][op_id] = {"key": key, "polled": 0, "created": time.strftime("%Y-%m-%dT%H:%M:%SZ", time.gmtime()),
                                      "result": forms_analyze(kind, data, model)}
        return 202, {"Operation-Location": f"{base}/{got.group(1)}/analyzeResults/{op_id}"}, None


def azure_answer(handler, method):
    """Answers a Blob storage or Form Recognizer request; False when the path is neither's."""
    url = urlparse(handler.path)
    length = int(handler.headers.get("Content-Length") or 0)
    if BLOB.match(url.path.rstrip("/")):
        body = handler.rfile.read(length) if length else b""
        status, headers, data = blob_call(handler, method, url, body)
    elif FORMS.search(url.path.rstrip("/")):
        body = handler.rfile.read(length) if length else b""
        status, headers, answer = forms_call(handler, method, url, body)
        data = b"" if answer is None else json.dumps(answer).encode()
        headers = dict(headers, **({"Content-Type": "application/json; charset=utf-8"} if data else {}))
    else:
        return False
    handler.send_response(status)
    for name, value in headers.items():
        handler.send_header(name, value)
    handler.send_header("Content-Length", str(len(data)))
    handler.end_headers()
    if method != "HEAD":
        handler.wfile.write(data)
    return True



def azure_or(plain, method):
    """The handler of method: Azure's routes first, then plain (the other services), else 404."""
    def do(self):
        if not azure_answer(self, method):
            plain(self) if plain else self.send_error(404)
    return do


for _method in ("GET", "POST", "PUT", "DELETE", "HEAD"):
    setattr(Handler, "do_" + _method, azure_or(getattr(Handler, "do_" + _method, None), _method))


# RSS feeds, for 010's UI.Rss (a module's Path points at .../rss/{name}): POST .../rss/{name} with title, link and
# description (form or JSON) keeps an item in the feed, newest first, stamped with the time it came; GET answers the
# feed as RSS 2.0 XML built from its kept items (a feed nothing was posted to has none). No title: 400.
RSS = re.compile(r"/rss/([^/]+)$")
RSS_FEEDS, RSS_LOCK = {}, threading.Lock()


def rss_post(name, body):
    try:
        data = json.loads(body) if body.strip().startswith("{") else {k: v[0] for k, v in parse_qs(body).items()}
    except ValueError:
        data = {}
    if not data.get("title"):
        return 400, "application/json; charset=utf-8", json.dumps({"error": "A title is needed."}).encode()
    item = {"title": data["title"], "link": data.get("link", ""), "description": data.get("description", ""),
            "pubDate": email.utils.formatdate(usegmt=True)}
    with RSS_LOCK:
        RSS_FEEDS.setdefault(name, []).insert(0, item)
        count = len(RSS_FEEDS[name])
    return 201, "application/json; charset=utf-8", json.dumps(dict(item, count=count)).encode()


def rss_get(name, base):
    with RSS_LOCK:
        items = list(RSS_FEEDS.get(name, []))
    xml = "".join(f"<item><title>{escape(i['title'])}</title><link>{escape(i['link'])}</link>"
                  f"<description>{escape(i['description'])}</description><pubDate>{i['pubDate']}</pubDate></item>"
                  for i in items)
    return 200, "application/rss+xml; charset=utf-8", (f'<?xml version="1.0" encoding="utf-8"?><rss version="2.0"><channel>'
                                                        f"<title>{escape(name)}</title><link>{escape(base)}</link>"
                                                        f"<description>{escape(name)}</description>{xml}</channel></rss>").encode()


def rss_or(plain, method):
    """The handler of method: the RSS feeds first, then plain."""
    def do(self):
        path = urlparse(self.path).path.rstrip("/")
        found = RSS.search(path)
        if not found:
            return plain(self) if plain else self.send_error(404)
        length = int(self.headers.get("Content-Length") or 0)
        body = self.rfile.read(length).decode() if length else ""
        status, ctype, data = (rss_post(found.group(1), body) if method == "POST" else
                               rss_get(found.group(1), f"http://{self.headers.get('Host', '')}{path}"))
        self.send_response(status)
        self.send_header("Content-Type", ctype)
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)
    return do


for _method in ("GET", "POST"):
    setattr(Handler, "do_" + _method, rss_or(getattr(Handler, "do_" + _method, None), _method))


if __name__ == "__main__":
    parser = argparse.ArgumentParser()
    parser.add_argument("--port", type=int, default=18600)
    parser.add_argument("--push-dir", default="/tmp/push-sink")
    parser.add_argument("--storage-key", default=AZURE["key"])
    parser.add_argument("--imap-port", type=int, default=18643)
    args = parser.parse_args()
    imap.serve(args.imap_port, imap_token_user)
    PUSH["dir"] = args.push_dir
    AZURE["key"] = args.storage_key
    ThreadingHTTPServer(("127.0.0.1", args.port), Handler).serve_forever()
