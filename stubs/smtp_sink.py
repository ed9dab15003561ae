#!/usr/bin/env python3
"""Stand-in for the SMTP server that the program sends its mails through, on 127.0.0.1 only; the settings
(SmtpHost, SmtpPort in elvavelConfig.json) point the program at it. It accepts every mail and keeps each one,
as received, in a .eml file of the folder --dir (default /tmp/smtp-sink). It never relays anything.
"""
import argparse
import os
import socketserver
import time
import uuid


class Handler(socketserver.StreamRequestHandler):
    def reply(self, line):
        self.wfile.write((line + "\r\n").encode())

    def handle(self):
        self.reply("220 localhost sink")
        sender, rcpts = None, []
        while True:
            raw = self.rfile.readline()
            if not raw:
                return
            cmd = raw.decode(errors="replace").strip()
            verb = cmd[:4].upper()
            if verb == "EHLO":
                self.reply("250-localhost")
                self.reply("250 8BITMIME")
            elif verb == "HELO":
                self.reply("250 localhost")
            elif verb == "MAIL":
                sender, rcpts = cmd[10:].strip(), []
                self.reply("250 OK")
            elif verb == "RCPT":
                rcpts.append(cmd[8:].strip())
                self.reply("250 OK")
            elif verb == "DATA":
                self.reply("354 End data with <CR><LF>.<CR><LF>")
                lines = []
                while True:
                    line = self.rfile.readline()
                    if not line or line in (b".\r\n", b".\n"):
                        break
                    lines.append(line[1:] if line.startswith(b"..") else line)
                name = os.path.join(self.server.dir, f"{time.time():.6f}-{uuid.uuid4().hex}.eml")
                with open(name, "wb") as f:
                    f.write(b"X-Sink-From: " + (sender or "").encode() + b"\r\n")
                    f.write(b"X-Sink-To: " + ", ".join(rcpts).encode() + b"\r\n")
                    f.writelines(lines)
                self.reply("250 OK")
            elif verb == "QUIT":
                self.reply("221 Bye")
                return
            else:
                self.reply("250 OK")


class Server(socketserver.ThreadingTCPServer):
    allow_reuse_address = True
    daemon_threads = True


if __name__ == "__main__":
    parser = argparse.ArgumentParser()
    parser.add_argument("--port", type=int, default=18625)
    parser.add_argument("--dir", default="/tmp/smtp-sink")
    args = parser.parse_args()
    os.makedirs(args.dir, exist_ok=True)
    with Server(("127.0.0.1", args.port), Handler) as server:
        server.dir = args.dir
        server.serve_forever()
