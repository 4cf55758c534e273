#!/usr/bin/python3
"""Stand-in for a U1EPA tracker on a serial line (the device RaldaDex reads its log from).

It opens a pseudo-terminal, links its slave to a path that Mono lists as a serial port
(/dev/ttyUSB9 unless --link says otherwise) and answers, in CR LF lines, the commands RaldaDex's
Fo_GetLog sends:
  AT$GETPDS=0                     stops a transfer (no answer)
  AT$GETPDS=2000,yy,M,d,h,m       streams the records it holds for that day from h:m, then
                                  OK:GETPDS; a day it holds nothing for gets ERROR:GETPDS
Each record is the 20-field U1EPA position line:
  modem id, GPS time, longitude, latitude, speed, direction, altitude, satellites, message id,
  IO in, IO out, analog 1, analog 2, RTC time, odometer, speed, mileage (m), RPM, voltage (mV),
  30 speed bytes in hex (one a second, oldest first)
made from the arguments: --records lines a day, 30 s apart, from --start on each --day. The
speed of second k of the day's log is --speed + |k % 120 - 60| / 2 and the mileage adds up what
that speed covers. Mono needs stubs/ptyshim (LD_PRELOAD) to open the pseudo-terminal.
"""
import argparse, datetime, os, select, signal, sys, time, tty

p = argparse.ArgumentParser(description=__doc__.splitlines()[0])
p.add_argument("--link", default="/dev/ttyUSB9", help="path linked to the pseudo-terminal")
p.add_argument("--modem", default="357000000000001", help="modem id")
p.add_argument("--day", action="append", help="a day it holds records for, yyyy-mm-dd (repeatable; default today)")
p.add_argument("--start", default="08:00:00", help="time of the first record of a day")
p.add_argument("--records", type=int, default=20, help="records a day, 30 s apart")
p.add_argument("--speed", type=int, default=40, help="base speed, km/h")
p.add_argument("--report", type=int, default=1, help="message id (report id) of the records")
p.add_argument("--lon", type=float, default=121.5654)
p.add_argument("--lat", type=float, default=25.0330)
p.add_argument("--voltage", type=int, default=12600, help="voltage, mV")
p.add_argument("--satellites", type=int, default=8)
p.add_argument("--mileage", type=int, default=100000, help="mileage at the start of a day, m")
p.add_argument("--delay", type=float, default=0.01, help="seconds between streamed lines")
a = p.parse_args()

days = [datetime.datetime.strptime(d, "%Y-%m-%d").date() for d in (a.day or [datetime.date.today().isoformat()])]
start = datetime.datetime.strptime(a.start, "%H:%M:%S").time()


def records(day, since):
    """The position lines of one day at or after the time since."""
    t0 = datetime.datetime.combine(day, start)
    mileage = float(a.mileage)
    lines = []
    for r in range(a.records):
        speeds = []
        for i in range(30):
            s = min(255, a.speed + abs((r * 30 + i) % 120 - 60) // 2)
            speeds.append(s)
            mileage += s * 1000.0 / 3600.0
        t = t0 + datetime.timedelta(seconds=30 * r + 29)
        if t.date() != day or t < since:
            continue
        stamp = t.strftime("%Y%m%d%H%M%S")
        fields = [a.modem, stamp, "%.6f" % a.lon, "%.6f" % a.lat, str(speeds[-1]), "90", "30",
                  str(a.satellites), str(a.report), "0", "0", "0", "0", stamp, str(int(mileage)),
                  str(speeds[-1]), str(int(mileage)), "1500", str(a.voltage),
                  "".join("%02X" % s for s in speeds)]
        lines.append(",".join(fields))
    return lines


master, slave = os.openpty()
tty.setraw(slave)
tty.setraw(master)
name = os.ttyname(slave)
if os.path.lexists(a.link):
    os.remove(a.link)
os.symlink(name, a.link)
signal.signal(signal.SIGTERM, lambda *x: sys.exit(0))
print("U1EPA tracker on %s (%s), days %s" % (a.link, name, ", ".join(map(str, days))), flush=True)


def send(line):
    os.write(master, (line + "\r\n").encode("ascii"))


def answer(cmd):
    if not cmd.upper().startswith("AT$GETPDS="):
        return
    args = cmd.split("=", 1)[1].split(",")
    if args == ["0"]:
        return
    try:
        yy, mo, dd, hh, mi = (int(x) for x in args[1:6])
        day = datetime.date(2000 + yy, mo, dd)
        since = datetime.datetime(day.year, day.month, day.day, hh, mi)
    except (ValueError, IndexError):
        send("ERROR:GETPDS")
        return
    lines = records(day, since) if day in days else []
    if not lines:
        send("ERROR:GETPDS")
        return
    for line in lines:
        send(line)
        time.sleep(a.delay)
    send("OK:GETPDS")


try:
    buf = b""
    while True:
        select.select([master], [], [])
        try:
            buf += os.read(master, 4096)
        except OSError:
            time.sleep(0.1)
            continue
        while True:
            cut = [i for i in (buf.find(b"\r"), buf.find(b"\n")) if i >= 0]
            if not cut:
                break
            line, buf = buf[:min(cut)], buf[min(cut) + 1:]
            line = line.decode("ascii", "replace").strip()
            if line:
                print("<", line, flush=True)
                answer(line)
finally:
    if os.path.islink(a.link):
        os.remove(a.link)
