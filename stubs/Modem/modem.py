#!/usr/bin/env python3
"""Stand-in for the GSM modem that the SMS module (002_Chat/src/_mireMexSMS) drives on its serial
port. It opens a pseudo-terminal and links its slave side to the port name of the SMS settings
(PortNum, e.g. /tmp/ttyGSM0), which Mono's SerialPort opens like any tty. It answers the AT
commands the code sends in PDU mode (AT, ATE0/1, AT+CGMI, AT+CGMM, AT+CMGF=0, AT+CSCA, AT+CNMI,
AT+CMGS with the PDU and Ctrl-Z, AT+CMGL, AT+CMGR, AT+CMGD), appends every PDU sent to
<dir>/sent.pdu, and stores as unread messages the files dropped into <dir>/inbox: *.pdu holding
an SMS-DELIVER PDU in hex, or *.txt holding the sender on the first line and the text below.
No +CMTI notices are sent: new messages are found through AT+CMGL (Mono raises no DataReceived).

    python3 stubs/Modem/modem.py --port /tmp/ttyGSM0 [--dir DIR] [--center +8613800100500]
"""
import argparse, os, select, signal, sys, time, tty


def semi_octets(digits):
    digits += "F" * (len(digits) % 2)
    return "".join(digits[i + 1] + digits[i] for i in range(0, len(digits), 2))


def deliver_pdu(sender, text):
    """An SMS-DELIVER PDU (no SMSC, UCS2 text) for a message typed into the inbox."""
    number = sender.strip()
    kind = "91" if number.startswith("+") else "81"
    number = number.lstrip("+")
    t = time.localtime()
    stamp = "".join(semi_octets("%02d" % v) for v in (t.tm_year % 100, t.tm_mon, t.tm_mday, t.tm_hour, t.tm_min, t.tm_sec))
    zone = (-time.altzone if t.tm_isdst else -time.timezone) // 900   # quarter hours, sign in bit 3
    tens, units = divmod(abs(zone), 10)
    stamp += "%d%X" % (units, tens | (8 if zone < 0 else 0))
    body = text.encode("utf-16-be")
    return "0004%02X%s%s0008%s%02X%s" % (len(number), kind, semi_octets(number), stamp, len(body), body.hex().upper())


class Modem:
    def __init__(self, fd, folder, center):
        self.fd, self.folder, self.center = fd, folder, center
        self.echo = True
        self.buf = b""
        self.pdu_len = None          # set while AT+CMGS waits for its PDU
        self.store = {}              # index -> [stat, pdu]; stat 0 unread, 1 read
        self.mr = 0
        os.makedirs(os.path.join(folder, "inbox"), exist_ok=True)

    def send(self, text):
        os.write(self.fd, text.encode("latin-1"))

    def feed(self, data):
        self.buf += data
        while True:
            if self.pdu_len is not None:
                end = min([i for i in (self.buf.find(b"\x1a"), self.buf.find(b"\x1b")) if i >= 0], default=-1)
                if end < 0:
                    return
                pdu, cancel = self.buf[:end].decode("latin-1").strip(), self.buf[end:end + 1] == b"\x1b"
                self.buf = self.buf[end + 1:]
                length, self.pdu_len = self.pdu_len, None
                self.send("\r\nOK\r\n" if cancel else self.submit(pdu, length))
                continue
            end = self.buf.find(b"\r")
            if end < 0:
                return
            line = self.buf[:end].decode("latin-1").strip("\n").strip()
            self.buf = self.buf[end + 1:]
            if line:
                self.send((line + "\r" if self.echo else "") + self.command(line))

    def submit(self, pdu, length):
        try:
            octets = bytes.fromhex(pdu)
            ok = len(octets) - octets[0] - 1 == length
        except (ValueError, IndexError):
            ok = False
        if not ok:
            return "\r\n+CMS ERROR: 304\r\n"
        with open(os.path.join(self.folder, "sent.pdu"), "a") as f:
            f.write(pdu + "\n")
        self.mr = (self.mr + 1) % 256
        return "\r\n+CMGS: %d\r\n\r\nOK\r\n" % self.mr

    def command(self, line):
        up = line.upper()
        if up in ("AT", "ATZ") or up.startswith("AT+CNMI=") or up.startswith("AT+CSCA="):
            return "\r\nOK\r\n"
        if up in ("ATE0", "ATE1"):
            self.echo = up == "ATE1"
            return "\r\nOK\r\n"
        if up == "AT+CGMI":
            return "\r\nStand-in\r\n\r\nOK\r\n"
        if up == "AT+CGMM":
            return "\r\nGSM PDU modem\r\n\r\nOK\r\n"
        if up == "AT+CMGF=0":
            return "\r\nOK\r\n"
        if up == "AT+CSCA?":
            return '\r\n+CSCA: "%s",145\r\n\r\nOK\r\n' % self.center
        if up.startswith("AT+CMGS="):
            self.pdu_len = int(up[8:])
            return "\r\n> "
        if up.startswith("AT+CMGL="):
            wanted = int(up[8:])
            out = ""
            for index in sorted(self.store):
                stat, pdu = self.store[index]
                if wanted == 4 or wanted == stat:
                    out += "\r\n+CMGL: %d,%d,,%d\r\n%s" % (index, stat, len(pdu) // 2 - int(pdu[:2], 16) - 1, pdu)
                    self.store[index][0] = 1
            return out + "\r\n\r\nOK\r\n"
        if up.startswith("AT+CMGR="):
            index = int(up[8:])
            if index not in self.store:
                return "\r\n+CMS ERROR: 321\r\n"
            stat, pdu = self.store[index]
            self.store[index][0] = 1
            return "\r\n+CMGR: %d,,%d\r\n%s\r\n\r\nOK\r\n" % (stat, len(pdu) // 2 - int(pdu[:2], 16) - 1, pdu)
        if up.startswith("AT+CMGD="):
            args = [int(a) for a in up[8:].split(",")]
            flag = args[1] if len(args) > 1 else 0
            if flag == 0:
                self.store.pop(args[0], None)
            else:
                for index in [i for i, (stat, _) in self.store.items() if flag == 4 or stat == 1]:
                    del self.store[index]
            return "\r\nOK\r\n"
        return "\r\nERROR\r\n"

    def take_inbox(self):
        inbox = os.path.join(self.folder, "inbox")
        for name in sorted(os.listdir(inbox)):
            path = os.path.join(inbox, name)
            if not (name.endswith(".pdu") or name.endswith(".txt")):
                continue
            with open(path, encoding="utf-8") as f:
                data = f.read()
            os.remove(path)
            if name.endswith(".txt"):
                sender, _, text = data.partition("\n")
                pdu = deliver_pdu(sender, text.rstrip("\n"))
            else:
                pdu = data.strip()
            index = next(i for i in range(1, 256) if i not in self.store)
            self.store[index] = [0, pdu]


def main():
    here = os.path.dirname(os.path.abspath(__file__))
    ap = argparse.ArgumentParser(description="GSM modem stand-in on a pseudo-terminal")
    ap.add_argument("--port", default="/tmp/ttyGSM0", help="link to create for the port (PortNum)")
    ap.add_argument("--dir", default=os.path.join(here, "data"), help="folder for sent.pdu and inbox/")
    ap.add_argument("--center", default="+8613800100500", help="service centre number for AT+CSCA?")
    a = ap.parse_args()
    master, slave = os.openpty()
    tty.setraw(slave)
    modem = Modem(master, a.dir, a.center)
    if os.path.lexists(a.port):
        os.remove(a.port)
    os.symlink(os.ttyname(slave), a.port)
    for sig in (signal.SIGTERM, signal.SIGHUP):
        signal.signal(sig, lambda *_: sys.exit(0))
    print("modem ready on %s -> %s" % (a.port, os.ttyname(slave)), flush=True)
    try:
        while True:
            ready, _, _ = select.select([master], [], [], 0.2)
            if ready:
                modem.feed(os.read(master, 4096))
            modem.take_inbox()
    finally:
        if os.path.islink(a.port) and os.readlink(a.port) == os.ttyname(slave):
            os.remove(a.port)


if __name__ == "__main__":
    main()
