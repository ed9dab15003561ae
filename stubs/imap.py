"""Stand-in for the users' IMAP mail servers (the webmail of 010's UI.Mail), plain IMAP4rev1 on 127.0.0.1 (the port
of services.py's --imap-port, 18643; a mail account's PopImapHost/PopImapPort point at it). services.py starts it, so
that XOAUTH2 sign-ins are checked against the access tokens of its Google and Microsoft OAuth routes.

Each user has a mailbox with the folders INBOX, Sent, Drafts and Trash, kept in memory. A user signs in with LOGIN (the
first password given for a user becomes that user's; another one is refused) or AUTHENTICATE XOAUTH2 (a bearer token
issued by the OAuth routes to the same e-mail address; else refused). Commands: CAPABILITY, NOOP, LOGOUT, LOGIN,
AUTHENTICATE, LIST / LSUB (reference and pattern with * and %), STATUS (MESSAGES, UNSEEN, RECENT, UIDNEXT,
UIDVALIDITY), SELECT, EXAMINE, CLOSE, UNSELECT, CHECK, APPEND (flags, date, literal: how mails are put in), SEARCH and
FETCH and STORE with or without UID: searches of ALL, SEEN, UNSEEN, FLAGGED, ANSWERED, DELETED, DRAFT, NOT, OR, FROM,
TO, CC, BCC, SUBJECT, BODY, TEXT, HEADER, SINCE / BEFORE / ON (arrival date), SENTSINCE / SENTBEFORE, LARGER, SMALLER,
UID and sequence sets, (groups); fetches of UID, FLAGS, INTERNALDATE, RFC822.SIZE, ENVELOPE, BODY[] / BODY.PEEK[] /
RFC822 (BODY[] marks the mail seen), BODY[HEADER], BODY[TEXT]; STORE of FLAGS, +FLAGS, -FLAGS (.SILENT).
"""
import base64
import email
import email.policy
import email.utils
import fnmatch
import re
import socketserver
import threading
import time
from datetime import datetime, timedelta, timezone

FOLDERS = ("INBOX", "Sent", "Drafts", "Trash")
MAILBOXES, PASSWORDS, LOCK = {}, {}, threading.RLock()
MONTHS = ("Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec")


class Bad(Exception):
    pass


def mailbox(user):
    return MAILBOXES.setdefault(user.lower(), {name: {"uidvalidity": int(time.time()), "uidnext": 1, "mails": []}
                                               for name in FOLDERS})


def find_folder(box, name):
    return next((k for k in box if k.upper() == name.upper()) if name.upper() == "INBOX" else
                (k for k in box if k == name), None)


# --- reading commands: atoms, "quoted", {literals}, (lists), with BODY[...] kept in one atom ---
def tokens(data, pos=0, close=None):
    out = []
    while pos < len(data):
        c = data[pos:pos + 1]
        if c == b" ":
            pos += 1
        elif c == b"(":
            inner, pos = tokens(data, pos + 1, b")")
            out.append(inner)
        elif close and c == close:
            return out, pos + 1
        elif c == b'"':
            end, text = pos + 1, bytearray()
            while data[end:end + 1] != b'"':
                if data[end:end + 1] == b"\\":
                    end += 1
                text += data[end:end + 1]
                end += 1
            out.append(bytes(text).decode("utf-8", "replace"))
            pos = end + 1
        elif c == b"\x00":  # a literal, put in by read_command as \x00<length>\x00<bytes>
            end = data.index(b"\x00", pos + 1)
            size = int(data[pos + 1:end])
            out.append(data[end + 1:end + 1 + size])
            pos = end + 1 + size
        else:
            end, depth = pos, 0
            while end < len(data):
                ch = data[end:end + 1]
                depth += ch == b"["
                depth -= ch == b"]"
                if depth == 0 and ch in (b" ", b")", b"("):
                    break
                end += 1
            out.append(data[pos:end].decode())
            pos = end
    return out, pos


def text(value):
    return value.decode("utf-8", "replace") if isinstance(value, bytes) else value


def seq_set(spec, top):
    """The numbers of a sequence set (1:3,5,7:*), * being top."""
    numbers = set()
    for part in str(spec).split(","):
        low, _, high = part.partition(":")
        low = top if low == "*" else int(low)
        high = low if not high else (top if high == "*" else int(high))
        numbers.update(range(min(low, high), max(low, high) + 1))
    return numbers


def imap_date(value):
    day, month, year = value.split("-")
    return datetime(int(year), MONTHS.index(month.capitalize()) + 1, int(day)).date()


def quoted(value):
    if value is None:
        return "NIL"
    value = str(value)
    if "\r" in value or "\n" in value or not value.isascii():
        data = value.encode()
        return "{%d}\r\n" % len(data) + data.decode("latin-1")
    return '"' + value.replace("\\", "\\\\").replace('"', '\\"') + '"'


class Mail:
    def __init__(self, uid, data, flags, arrived):
        self.uid, self.data, self.flags, self.arrived = uid, data, set(flags), arrived
        self.message = email.message_from_bytes(data, policy=email.policy.compat32)

    def header(self, name):
        values = self.message.get_all(name) or []
        return " ".join(str(email.header.make_header(email.header.decode_header(v))) for v in values)

    def body_text(self):
        parts = []
        for part in self.message.walk():
            if part.get_content_maintype() == "text":
                payload = part.get_payload(decode=True) or b""
                parts.append(payload.decode(part.get_content_charset() or "utf-8", "replace"))
        return "\n".join(parts)

    def sent(self):
        try:
            return email.utils.parsedate_to_datetime(self.message["Date"]).date()
        except (TypeError, ValueError):
            return self.arrived.date()

    def addresses(self, name):
        found = email.utils.getaddresses(self.message.get_all(name) or [])
        if not found:
            return "NIL"
        items = []
        for real, address in found:
            local, _, host = address.partition("@")
            items.append("(%s NIL %s %s)" % (quoted(real or None), quoted(local), quoted(host or None)))
        return "(" + "".join(items) + ")"

    def envelope(self):
        raw = lambda name: None if self.message[name] is None else re.sub(r"\r?\n[ \t]+", " ", str(self.message[name]))
        sender = "Sender" if self.message["Sender"] else "From"
        reply = "Reply-To" if self.message["Reply-To"] else "From"
        return "(%s %s %s %s %s %s %s %s %s %s)" % (
            quoted(raw("Date")), quoted(raw("Subject")), self.addresses("From"), self.addresses(sender),
            self.addresses(reply), self.addresses("To"), self.addresses("Cc"), self.addresses("Bcc"),
            quoted(raw("In-Reply-To")), quoted(raw("Message-ID")))


def matches(mail, seq, keys, top_uid, count):
    """Whether mail (number seq) meets all the search keys; keys are consumed from the list."""
    def one():
        key = keys.pop(0)
        if isinstance(key, list):
            return matches(mail, seq, list(key), top_uid, count)
        k = text(key).upper()
        flag = {"SEEN": "\\Seen", "FLAGGED": "\\Flagged", "ANSWERED": "\\Answered", "DELETED": "\\Deleted",
                "DRAFT": "\\Draft"}
        if k == "ALL":
            return True
        if k in flag:
            return flag[k] in mail.flags
        if k.startswith("UN") and k[2:] in flag:
            return flag[k[2:]] not in mail.flags
        if k in ("NEW", "RECENT"):
            return "\\Seen" not in mail.flags
        if k == "OLD":
            return True
        if k == "NOT":
            return not one()
        if k == "OR":
            first, second = one(), one()
            return first or second
        if k in ("FROM", "TO", "CC", "BCC", "SUBJECT"):
            return text(keys.pop(0)).lower() in mail.header(k.capitalize()).lower()
        if k == "BODY":
            return text(keys.pop(0)).lower() in mail.body_text().lower()
        if k == "TEXT":
            word = text(keys.pop(0)).lower()
            return word in mail.data.decode("utf-8", "replace").lower() or word in mail.body_text().lower()
        if k == "HEADER":
            name, value = text(keys.pop(0)), text(keys.pop(0)).lower()
            return mail.message[name] is not None and value in mail.header(name).lower()
        if k in ("SINCE", "BEFORE", "ON", "SENTSINCE", "SENTBEFORE", "SENTON"):
            day, when = imap_date(text(keys.pop(0))), mail.sent() if k.startswith("SENT") else mail.arrived.date()
            return {"SINCE": when >= day, "BEFORE": when < day, "ON": when == day}[k.replace("SENT", "")]
        if k in ("LARGER", "SMALLER"):
            size = int(text(keys.pop(0)))
            return len(mail.data) > size if k == "LARGER" else len(mail.data) < size
        if k == "UID":
            return mail.uid in seq_set(text(keys.pop(0)), top_uid)
        if re.fullmatch(r"[\d*:,]+", k):
            return seq in seq_set(k, count)
        raise Bad("Unknown search key " + k)

    ok = True
    while keys:
        ok = one() and ok
    return ok


class Session(socketserver.StreamRequestHandler):
    tokens_check = None  # set by serve(): the e-mail address a bearer token was issued to, or None

    def send(self, line):
        self.wfile.write((line + "\r\n").encode("latin-1"))

    def read_command(self):
        """A whole command line, its literals read after a continuation and put in as \\x00<n>\\x00<bytes>."""
        data = bytearray()
        while True:
            line = self.rfile.readline()
            if not line:
                return None
            line = line.rstrip(b"\r\n")
            literal = re.search(rb"\{(\d+)(\+?)\}$", line)
            if not literal:
                return bytes(data + line)
            data += line[:literal.start()]
            if not literal.group(2):
                self.send("+ Ready for the literal")
                self.wfile.flush()
            size = int(literal.group(1))
            data += b"\x00%d\x00" % size + self.rfile.read(size)

    def handle(self):
        self.user, self.folder, self.read_only = None, None, False
        self.send("* OK [CAPABILITY IMAP4rev1 AUTH=XOAUTH2 SASL-IR] IMAP stand-in ready")
        while True:
            self.wfile.flush()
            line = self.read_command()
            if line is None:
                return
            parts, _ = tokens(line)
            if len(parts) < 2:
                self.send("* BAD Empty command")
                continue
            tag, command, args = text(parts[0]), text(parts[1]).upper(), parts[2:]
            if command == "UID" and args:
                command, args, by_uid = "UID " + text(args[0]).upper(), args[1:], True
            else:
                by_uid = False
            try:
                with LOCK:
                    done = self.run(tag, command.replace("UID ", ""), args, by_uid)
            except Bad as e:
                self.send(f"{tag} BAD {e}")
                continue
            except (IndexError, ValueError, KeyError) as e:
                self.send(f"{tag} BAD Bad arguments: {e}")
                continue
            if done is False:
                return

    def signed_in(self, tag, user):
        self.user = user.lower()
        mailbox(self.user)
        self.send(f"{tag} OK [CAPABILITY IMAP4rev1 AUTH=XOAUTH2 SASL-IR] Signed in")

    def selected(self):
        if self.folder is None or self.user is None:
            raise Bad("No folder selected")
        return mailbox(self.user)[self.folder]["mails"]

    def run(self, tag, command, args, by_uid):
        if command == "CAPABILITY":
            self.send("* CAPABILITY IMAP4rev1 AUTH=XOAUTH2 SASL-IR")
        elif command == "NOOP" or command == "CHECK":
            pass
        elif command == "LOGOUT":
            self.send("* BYE Logging out")
            self.send(f"{tag} OK Logged out")
            self.wfile.flush()
            return False
        elif command == "LOGIN":
            user, password = text(args[0]), text(args[1])
            if PASSWORDS.setdefault(user.lower(), password) != password:
                return self.send(f"{tag} NO [AUTHENTICATIONFAILED] Wrong password")
            return self.signed_in(tag, user)
        elif command == "AUTHENTICATE":
            if text(args[0]).upper() != "XOAUTH2":
                return self.send(f"{tag} NO Only XOAUTH2 is served")
            if len(args) > 1:
                answer = text(args[1])
            else:
                self.send("+ ")
                self.wfile.flush()
                answer = self.rfile.readline().decode().strip()
            fields = dict(f.split("=", 1) for f in base64.b64decode(answer).decode().split("\x01") if "=" in f)
            bearer = fields.get("auth", "")
            issued_to = self.tokens_check(bearer[7:] if bearer.startswith("Bearer ") else "")
            user = fields.get("user", "")
            if not issued_to or issued_to.lower() != user.lower():
                return self.send(f"{tag} NO [AUTHENTICATIONFAILED] The token is unknown or not this user's")
            return self.signed_in(tag, user)
        elif self.user is None:
            return self.send(f"{tag} NO Sign in first")
        elif command in ("LIST", "LSUB"):
            ref, pattern = text(args[0]), text(args[1])
            if pattern == "":
                self.send(f'* {command} (\\Noselect) "/" ""')
            else:
                rx = re.compile(re.escape(ref + pattern).replace(r"\*", ".*").replace("%", "[^/]*") + "$", re.I)
                for name in mailbox(self.user):
                    if rx.match(name):
                        self.send(f'* {command} (\\HasNoChildren) "/" {quoted(name)}')
        elif command == "STATUS":
            name = find_folder(mailbox(self.user), text(args[0]))
            if name is None:
                return self.send(f"{tag} NO [NONEXISTENT] No folder {text(args[0])}")
            f = mailbox(self.user)[name]
            values = {"MESSAGES": len(f["mails"]), "UNSEEN": sum("\\Seen" not in m.flags for m in f["mails"]),
                      "RECENT": 0, "UIDNEXT": f["uidnext"], "UIDVALIDITY": f["uidvalidity"]}
            items = " ".join(f"{text(i).upper()} {values[text(i).upper()]}" for i in args[1])
            self.send(f"* STATUS {quoted(name)} ({items})")
        elif command in ("SELECT", "EXAMINE"):
            name = find_folder(mailbox(self.user), text(args[0]))
            if name is None:
                self.folder = None
                return self.send(f"{tag} NO [NONEXISTENT] No folder {text(args[0])}")
            self.folder, self.read_only = name, command == "EXAMINE"
            f = mailbox(self.user)[name]
            self.send("* FLAGS (\\Answered \\Flagged \\Deleted \\Seen \\Draft)")
            self.send("* OK [PERMANENTFLAGS (\\Answered \\Flagged \\Deleted \\Seen \\Draft \\*)] Flags")
            self.send(f"* {len(f['mails'])} EXISTS")
            self.send("* 0 RECENT")
            self.send(f"* OK [UIDVALIDITY {f['uidvalidity']}] UIDs valid")
            self.send(f"* OK [UIDNEXT {f['uidnext']}] Next UID")
            return self.send(f"{tag} OK [{'READ-ONLY' if self.read_only else 'READ-WRITE'}] {command} completed")
        elif command in ("CLOSE", "UNSELECT"):
            self.folder = None
        elif command == "APPEND":
            name = find_folder(mailbox(self.user), text(args[0]))
            if name is None:
                return self.send(f"{tag} NO [TRYCREATE] No folder {text(args[0])}")
            flags = [text(x) for x in args[1]] if isinstance(args[1], list) else []
            rest = args[2:] if isinstance(args[1], list) else args[1:]
            arrived = datetime.now(timezone.utc)
            if len(rest) > 1:
                arrived = datetime.strptime(text(rest[0]).strip(), "%d-%b-%Y %H:%M:%S %z")
            f = mailbox(self.user)[name]
            f["mails"].append(Mail(f["uidnext"], bytes(rest[-1]), flags, arrived))
            f["uidnext"] += 1
            return self.send(f"{tag} OK [APPENDUID {f['uidvalidity']} {f['uidnext'] - 1}] APPEND completed")
        elif command == "SEARCH":
            mails = self.selected()
            keys = list(args)
            if keys and text(keys[0]).upper() == "CHARSET":
                keys = keys[2:]
            top = mails[-1].uid if mails else 0
            found = [str(m.uid if by_uid else i + 1) for i, m in enumerate(mails)
                     if matches(m, i + 1, list(keys), top, len(mails))]
            self.send("* SEARCH" + "".join(" " + n for n in found))
        elif command == "FETCH":
            self.fetch(args, by_uid)
        elif command == "STORE":
            mails = self.selected()
            wanted = seq_set(text(args[0]), mails[-1].uid if by_uid and mails else len(mails))
            how, flags = text(args[1]).upper(), {text(x) for x in (args[2] if isinstance(args[2], list) else args[2:])}
            for i, m in enumerate(mails):
                if (m.uid if by_uid else i + 1) in wanted:
                    m.flags = flags if how.startswith("FLAGS") else m.flags | flags if how.startswith("+") else m.flags - flags
                    if not how.endswith(".SILENT"):
                        self.send(f"* {i + 1} FETCH ({'UID %d ' % m.uid if by_uid else ''}FLAGS ({' '.join(sorted(m.flags))}))")
        else:
            return self.send(f"{tag} BAD Unknown command {command}")
        self.send(f"{tag} OK {command} completed")

    def fetch(self, args, by_uid):
        mails = self.selected()
        wanted = seq_set(text(args[0]), mails[-1].uid if by_uid and mails else len(mails)) if mails else set()
        items = [text(x).upper() for x in (args[1] if isinstance(args[1], list) else args[1:])]
        macros = {"ALL": ["FLAGS", "INTERNALDATE", "RFC822.SIZE", "ENVELOPE"], "FAST": ["FLAGS", "INTERNALDATE", "RFC822.SIZE"],
                  "FULL": ["FLAGS", "INTERNALDATE", "RFC822.SIZE", "ENVELOPE"]}
        items = [i for item in items for i in macros.get(item, [item])]
        if by_uid and "UID" not in items:
            items.insert(0, "UID")
        for i, m in enumerate(mails):
            if (m.uid if by_uid else i + 1) not in wanted:
                continue
            out = []
            for item in items:
                head, _, body = m.data.partition(b"\r\n\r\n") if b"\r\n\r\n" in m.data else m.data.partition(b"\n\n")
                section = re.fullmatch(r"(BODY(?:\.PEEK)?)\[(HEADER|TEXT|)\](?:<(\d+)\.(\d+)>)?|RFC822", item)
                if item == "UID":
                    out.append(f"UID {m.uid}")
                elif item == "FLAGS":
                    out.append(f"FLAGS ({' '.join(sorted(m.flags))})")
                elif item == "INTERNALDATE":
                    out.append('INTERNALDATE "%s"' % m.arrived.strftime("%d-%b-%Y %H:%M:%S %z"))
                elif item == "RFC822.SIZE":
                    out.append(f"RFC822.SIZE {len(m.data)}")
                elif item == "ENVELOPE":
                    out.append("ENVELOPE " + m.envelope())
                elif section:
                    part = {"HEADER": head + b"\r\n\r\n", "TEXT": body}.get(section.group(2), m.data) if section.group(1) else m.data
                    if section.group(1) and section.group(3):
                        part = part[int(section.group(3)):int(section.group(3)) + int(section.group(4))]
                    name = "RFC822" if item == "RFC822" else "BODY[%s]%s" % (section.group(2), "<%s>" % section.group(3) if section.group(3) else "")
                    out.append("%s {%d}\r\n%s" % (name, len(part), part.decode("latin-1")))
                    if ".PEEK" not in item and not self.read_only:
                        m.flags.add("\\Seen")
                else:
                    raise Bad("Unknown fetch item " + item)
            self.send(f"* {i + 1} FETCH ({' '.join(out)})")


class Server(socketserver.ThreadingTCPServer):
    daemon_threads = True
    allow_reuse_address = True


def serve(port, tokens_check):
    """Serves IMAP on 127.0.0.1:port in a thread; tokens_check(token) gives the e-mail a bearer token was issued to."""
    Session.tokens_check = staticmethod(tokens_check)
    server = Server(("127.0.0.1", port), Session)
    threading.Thread(target=server.serve_forever, daemon=True).start()
    return server
