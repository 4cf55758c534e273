#!/usr/bin/python3
"""Stand-in for a GSM modem on a serial line (the modem SMSCOMM, 002, sends and receives SMS with).

It opens a pseudo-terminal, links its slave to a path (COM7 in the working directory unless
--link says otherwise: under Mono, SMSCOMM's port "COM7" is that file) and speaks the AT dialogue
of 3GPP TS 27.005/27.007 that SMSCOMM uses, with verbose result codes (CR LF OK CR LF):
  ATE0/ATE1, AT+CMEE=n, AT+CSCA="n", AT+CPMS="SM" (empty SIM), AT+COPS? (--operator),
  AT+CSQ (--rssi), AT+CMGF=0 (PDU) or 1 (text), AT+CNMI=m,mt,...
  AT+CMGS: text mode  AT+CMGS=<number>, "> ", the text up to Ctrl-Z (ESC cancels);
           PDU mode   AT+CMGS=<octets>, "> ", an SMS-SUBMIT in hex up to Ctrl-Z, checked against
                      the octet count (+CMS ERROR: 304 if they differ).
  Each message sent is printed as a line: SMS to <number> (<coding>): <text>
  A message to the --refuse number is not sent: +CMS ERROR: 500.
Echo is on until ATE0, as on a modem fresh from reset. Once AT+CNMI asks for new messages to be
routed to the terminal (mt=2), each --sms NUMBER TEXT is handed over as +CMT, --wait seconds
apart: in text mode +CMT: "<number>",,"<time>" and the text on the next line; in PDU mode
+CMT: ,<octets> and an SMS-DELIVER in hex (GSM 7-bit default alphabet, or UCS2 with --ucs2).
Mono needs stubs/ptyshim (LD_PRELOAD) to open the pseudo-terminal.
"""
import argparse, datetime, os, select, signal, sys, time, tty

p = argparse.ArgumentParser(description=__doc__.splitlines()[0])
p.add_argument("--link", default="COM7", help="path linked to the pseudo-terminal")
p.add_argument("--sms", nargs=2, action="append", default=[], metavar=("NUMBER", "TEXT"),
               help="an incoming message (repeatable)")
p.add_argument("--ucs2", action="store_true", help="incoming PDUs in UCS2 instead of 7-bit")
p.add_argument("--smsc", default="+886932400821", help="service centre named in incoming PDUs")
p.add_argument("--operator", default="Chunghwa Telecom")
p.add_argument("--rssi", type=int, default=20, help="AT+CSQ signal, 0-31 or 99")
p.add_argument("--wait", type=float, default=0.5, help="seconds before each incoming message")
p.add_argument("--refuse", help="a number the network refuses messages to")
a = p.parse_args()

# GSM 03.38 default alphabet and its extension table (reached through escape 0x1B).
GSM = ("@£$¥èéùìòÇ\nØø\rÅåΔ_ΦΓΛΩΠΨΣΘΞ\x1bÆæßÉ !\"#¤%&'()*+,-./0123456789:;<=>?"
       "¡ABCDEFGHIJKLMNOPQRSTUVWXYZÄÖÑÜ§¿abcdefghijklmnopqrstuvwxyzäöñüà")
EXT = {0x0A: "\f", 0x14: "^", 0x28: "{", 0x29: "}", 0x2F: "\\", 0x3C: "[", 0x3D: "~",
       0x3E: "]", 0x40: "|", 0x65: "€"}


def to_septets(text):
    out = []
    for ch in text:
        if ch in GSM:
            out.append(GSM.index(ch))
        else:
            code = [k for k, v in EXT.items() if v == ch]
            if not code:
                raise ValueError("not in the GSM alphabet: %r" % ch)
            out += [0x1B, code[0]]
    return out


def from_septets(septets):
    text, esc = "", False
    for s in septets:
        if esc:
            text += EXT.get(s, " ")
            esc = False
        elif s == 0x1B:
            esc = True
        else:
            text += GSM[s]
    return text


def pack7(septets):
    bits, n, out = 0, 0, bytearray()
    for s in septets:
        bits |= s << n
        n += 7
        while n >= 8:
            out.append(bits & 0xFF)
            bits >>= 8
            n -= 8
    if n:
        out.append(bits)
    return bytes(out)


def unpack7(data, count):
    bits = int.from_bytes(data, "little")
    return [(bits >> (7 * i)) & 0x7F for i in range(count)]


def semi_octets(digits):
    digits += "F" * (len(digits) % 2)
    return "".join(digits[i + 1] + digits[i] for i in range(0, len(digits), 2))


def address(number):
    """Digit count, type of address (145 international, 129 unknown) and swapped digits."""
    digits = number.lstrip("+")
    return "%02X%02X%s" % (len(digits), 0x91 if number.startswith("+") else 0x81, semi_octets(digits))


def deliver_pdu(number, text, when):
    """SMSC information and the SMS-DELIVER TPDU (hex) of an incoming message, and the TPDU's
    length in octets."""
    smsc = address(a.smsc)[2:]
    smsc = "%02X%s" % (len(smsc) // 2, smsc)
    if a.ucs2:
        dcs, ud = 0x08, text.encode("utf-16-be")
        udl = len(ud)
    else:
        septets = to_septets(text)
        dcs, ud, udl = 0x00, pack7(septets), len(septets)
    if len(ud) > 140:
        sys.exit("message does not fit one SMS (%d octets): %s" % (len(ud), text))
    tz = when.utcoffset().total_seconds() // 900 if when.utcoffset() else 0
    stamp = semi_octets(when.strftime("%y%m%d%H%M%S") + "%02d" % abs(tz))
    if tz < 0:
        stamp = stamp[:-1] + "%X" % (int(stamp[-1], 16) | 8)
    tpdu = "04" + address(number) + "00%02X" % dcs + stamp + "%02X" % udl + ud.hex().upper()
    return smsc + tpdu, len(tpdu) // 2


def submit_text(pdu, octets):
    """Destination, coding and text of an SMS-SUBMIT (hex with its SMSC information), or None
    when the PDU is malformed or its TPDU length differs from octets."""
    try:
        b = bytes.fromhex(pdu)
        i = b[0] + 1
        if len(b) - i != octets or b[i] & 0x03 != 0x01:
            return None
        vpf = (b[i] >> 3) & 0x03
        n = b[i + 2]
        digits = b[i + 4:i + 4 + (n + 1) // 2].hex().upper()
        number = "".join(digits[k + 1] + digits[k] for k in range(0, len(digits), 2))[:n]
        if b[i + 3] & 0x70 == 0x10:
            number = "+" + number
        j = i + 4 + (n + 1) // 2
        dcs = b[j + 1]
        j += 2 + {0: 0, 2: 1}.get(vpf, 7)
        udl, ud = b[j], b[j + 1:]
        if dcs & 0x0C == 0x08:
            return number, "ucs2", ud[:udl].decode("utf-16-be")
        if dcs & 0x0C == 0x04:
            return number, "8-bit", ud[:udl].decode("latin-1")
        if len(ud) != (udl * 7 + 7) // 8:
            return None
        return number, "7-bit", from_septets(unpack7(ud, udl))
    except (IndexError, ValueError):
        return None


master, slave = os.openpty()
tty.setraw(slave)
tty.setraw(master)
name = os.ttyname(slave)
if os.path.lexists(a.link):
    os.remove(a.link)
os.symlink(name, a.link)
signal.signal(signal.SIGTERM, lambda *x: sys.exit(0))
print("GSM modem on %s (%s)" % (a.link, name), flush=True)

state = {"echo": True, "cmgf": 0, "csca": a.smsc, "mt": 0, "cmee": 0, "mr": 0}
pending = list(a.sms)
due = None          # when the next incoming message is handed over
prompt = None       # the AT+CMGS argument while the modem takes a message body


def send(text):
    os.write(master, text.encode("latin-1", "replace"))


def result(*lines):
    for line in lines:
        send("\r\n%s\r\n" % line)


def error(code):
    result("+CMS ERROR: %d" % code if state["cmee"] else "ERROR")


def command(line):
    global prompt, due
    cmd = line.strip()
    up = cmd.upper()
    if state["echo"]:
        send(line + "\r")
    if up in ("AT", ""):
        result("OK")
    elif up in ("ATE0", "ATE1", "ATE"):
        state["echo"] = up == "ATE1"
        result("OK")
    elif up.startswith("AT+CMEE="):
        state["cmee"] = int(up[8:] or 0)
        result("OK")
    elif up.startswith("AT+CSCA="):
        state["csca"] = cmd[8:].split(",")[0].strip('"')
        result("OK")
    elif up == "AT+CSCA?":
        result('+CSCA: "%s",%d' % (state["csca"], 145 if state["csca"].startswith("+") else 129), "OK")
    elif up in ("AT+CMGF=0", "AT+CMGF=1"):
        state["cmgf"] = int(up[-1])
        result("OK")
    elif up == "AT+CMGF?":
        result("+CMGF: %d" % state["cmgf"], "OK")
    elif up.startswith("AT+CPMS="):
        result("+CPMS: 0,20,0,20,0,20", "OK")
    elif up.startswith("AT+CNMI="):
        args = up[8:].split(",")
        state["mt"] = int(args[1]) if len(args) > 1 and args[1] else 0
        if state["mt"] == 2 and pending and due is None:
            due = time.time() + a.wait
        result("OK")
    elif up == "AT+COPS?":
        result('+COPS: 0,0,"%s"' % a.operator if a.operator else "+COPS: 0", "OK")
    elif up == "AT+CSQ":
        result("+CSQ: %d,99" % a.rssi, "OK")
    elif up.startswith("AT+CMGS="):
        arg = cmd[8:].split(",")[0].strip('"')
        if state["cmgf"] == 0 and not arg.isdigit():
            error(304)
            return
        prompt = (arg, bytearray())
        send("\r\n> ")
    else:
        result("ERROR")


def body_done(data):
    """A message body ended with Ctrl-Z: send it, i.e. record it."""
    arg, cmgf = prompt[0], state["cmgf"]
    if cmgf == 1:
        sent = (arg, "text", data.decode("latin-1"))
    else:
        sent = submit_text(data.decode("ascii", "replace").strip(), int(arg))
    if sent is None:
        error(304)
        return
    if sent[0] == a.refuse:
        error(500)
        return
    state["mr"] = (state["mr"] + 1) % 256
    print("SMS to %s (%s): %s" % (sent[0], sent[1], sent[2].encode("unicode_escape").decode("ascii")),
          flush=True)
    time.sleep(0.1)
    result("+CMGS: %d" % state["mr"], "OK")


def deliver():
    number, text = pending.pop(0)
    when = datetime.datetime.now().astimezone()
    if state["cmgf"] == 1:
        stamp = when.strftime("%y/%m/%d,%H:%M:%S") + "%+03d" % ((when.utcoffset().total_seconds() // 900) if when.utcoffset() else 0)
        result('+CMT: "%s",,"%s"' % (number, stamp))
        send(text + "\r\n")
    else:
        pdu, octets = deliver_pdu(number, text, when)
        result("+CMT: ,%d" % octets)
        send(pdu + "\r\n")
    print("SMS from %s: %s" % (number, text), flush=True)


try:
    buf = b""
    while True:
        timeout = None if due is None else max(0.0, due - time.time())
        ready, _, _ = select.select([master], [], [], timeout)
        if not ready:
            if prompt is None:
                deliver()
            due = time.time() + a.wait if pending else None
            continue
        try:
            buf += os.read(master, 4096)
        except OSError:
            time.sleep(0.1)
            continue
        while buf:
            if prompt is not None:
                ends = [i for i in (buf.find(b"\x1a"), buf.find(b"\x1b")) if i >= 0]
                if not ends:
                    prompt[1].extend(buf.replace(b"\r", b"\n"))
                    buf = b""
                    break
                cut = min(ends)
                prompt[1].extend(buf[:cut].replace(b"\r", b"\n"))
                end, buf = buf[cut], buf[cut + 1:]
                if end == 0x1a:
                    body_done(bytes(prompt[1]))
                else:
                    result("OK")
                prompt = None
                continue
            cut = buf.find(b"\r")
            if cut < 0:
                break
            line, buf = buf[:cut], buf[cut + 1:]
            line = line.replace(b"\n", b"").replace(b"\x1a", b"").decode("latin-1")
            if line.strip():
                print("<", line, flush=True)
                command(line)
finally:
    if os.path.islink(a.link):
        os.remove(a.link)
