#!/usr/bin/env python3
"""Mail server stand-in: the Internet mail server the mail pages (OpenSMTP/OpenPOP stand-ins) talk to can't be had.
SMTP and POP3 on this machine (address and ports from the command line). A message sent to name@anything is
kept as a file in DIR/name/; a POP3 login as name (or name@anything) lists, reads and deletes those. Any password."""
import argparse, base64, os, socketserver, threading, time

def box(args, name):
    d = os.path.join(args.dir, name.split("@")[0].strip().lower())
    os.makedirs(d, exist_ok=True)
    return d

class Smtp(socketserver.StreamRequestHandler):
    def send(self, line): self.wfile.write((line + "\r\n").encode())
    def handle(self):
        self.send("220 localhost ESMTP stand-in")
        rcpts = []
        while True:
            line = self.rfile.readline().decode("latin-1")
            if not line: return
            cmd = line.strip().split(" ", 1)[0].upper()
            if cmd in ("EHLO", "HELO"):
                self.wfile.write(b"250-localhost\r\n250-AUTH PLAIN LOGIN\r\n250 8BITMIME\r\n")
            elif cmd == "AUTH":
                mech = line.split()[1].upper()
                if mech == "LOGIN" and len(line.split()) < 3:
                    self.send("334 VXNlcm5hbWU6"); self.rfile.readline()
                    self.send("334 UGFzc3dvcmQ6"); self.rfile.readline()
                elif mech == "PLAIN" and len(line.split()) < 3:
                    self.send("334 "); self.rfile.readline()
                elif mech == "LOGIN":
                    self.send("334 UGFzc3dvcmQ6"); self.rfile.readline()
                self.send("235 Authentication successful")
            elif cmd == "MAIL": rcpts = []; self.send("250 OK")
            elif cmd == "RCPT":
                rcpts.append(line.split(":", 1)[1].strip().split()[0].strip("<>")); self.send("250 OK")
            elif cmd == "DATA":
                if not rcpts: self.send("503 No recipients"); continue
                self.send("354 End data with <CR><LF>.<CR><LF>")
                data = b""
                while True:
                    l = self.rfile.readline()
                    if l in (b".\r\n", b".\n", b""): break
                    data += l[1:] if l.startswith(b"..") else l
                name = "%d-%d.eml" % (time.time() * 1000000, threading.get_ident())
                for r in rcpts:
                    with open(os.path.join(box(self.server.args, r), name), "wb") as f: f.write(data)
                self.send("250 OK queued")
            elif cmd == "QUIT": self.send("221 Bye"); return
            elif cmd in ("RSET", "NOOP"): rcpts = [] if cmd == "RSET" else rcpts; self.send("250 OK")
            else: self.send("502 Command not implemented")

class Pop3(socketserver.StreamRequestHandler):
    def send(self, line): self.wfile.write((line + "\r\n").encode())
    def handle(self):
        self.send("+OK POP3 stand-in ready")
        user, msgs, dele = None, None, set()
        while True:
            line = self.rfile.readline().decode("latin-1")
            if not line: return
            parts = line.strip().split()
            cmd = parts[0].upper() if parts else ""
            arg = parts[1:]
            if cmd == "CAPA": self.wfile.write(b"+OK\r\nUSER\r\nUIDL\r\nTOP\r\n.\r\n")
            elif cmd == "USER": user = arg[0] if arg else ""; self.send("+OK")
            elif cmd == "PASS":
                if not user: self.send("-ERR USER first"); continue
                d = box(self.server.args, user)
                msgs = [os.path.join(d, f) for f in sorted(os.listdir(d))]
                self.send("+OK %d messages" % len(msgs))
            elif cmd == "QUIT":
                for i in dele: os.remove(msgs[i])
                self.send("+OK Bye"); return
            elif msgs is None: self.send("-ERR not logged in")
            elif cmd == "STAT":
                live = [i for i in range(len(msgs)) if i not in dele]
                self.send("+OK %d %d" % (len(live), sum(os.path.getsize(msgs[i]) for i in live)))
            elif cmd in ("LIST", "UIDL"):
                val = (lambda i: os.path.getsize(msgs[i])) if cmd == "LIST" else (lambda i: os.path.basename(msgs[i])[:-4])
                if arg:
                    i = int(arg[0]) - 1
                    if 0 <= i < len(msgs) and i not in dele: self.send("+OK %d %s" % (i + 1, val(i)))
                    else: self.send("-ERR no such message")
                else:
                    self.send("+OK")
                    for i in range(len(msgs)):
                        if i not in dele: self.send("%d %s" % (i + 1, val(i)))
                    self.send(".")
            elif cmd in ("RETR", "TOP"):
                i = int(arg[0]) - 1 if arg else -1
                if not (0 <= i < len(msgs)) or i in dele: self.send("-ERR no such message"); continue
                data = open(msgs[i], "rb").read().replace(b"\r\n", b"\n").split(b"\n")
                if cmd == "TOP":
                    end = data.index(b"") if b"" in data else len(data)
                    data = data[:end + 1 + int(arg[1])]
                self.send("+OK")
                for l in data: self.wfile.write((b"." + l if l.startswith(b".") else l) + b"\r\n")
                self.send(".")
            elif cmd == "DELE": dele.add(int(arg[0]) - 1); self.send("+OK")
            elif cmd == "RSET": dele.clear(); self.send("+OK")
            elif cmd == "NOOP": self.send("+OK")
            else: self.send("-ERR unknown command")

class Server(socketserver.ThreadingTCPServer):
    allow_reuse_address = daemon_threads = True

if __name__ == "__main__":
    p = argparse.ArgumentParser()
    p.add_argument("--host", default="127.0.0.1")
    p.add_argument("--smtp", type=int, default=25)
    p.add_argument("--pop3", type=int, default=110)
    p.add_argument("--dir", required=True)
    args = p.parse_args()
    servers = [Server((args.host, args.smtp), Smtp), Server((args.host, args.pop3), Pop3)]
    for s in servers:
        s.args = args
        threading.Thread(target=s.serve_forever, daemon=True).start()
    threading.Event().wait()
