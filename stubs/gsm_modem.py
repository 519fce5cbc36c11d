#!/usr/bin/env python3
"""Stand-in for a GSM modem, not a real one: a pseudo-terminal that answers the AT commands GSM_GPI
sends in text mode (AT+CMGF, AT+CMGS, AT+CMGL, AT+CMGD, AT).

Each SMS it is asked to send is printed as "SMS to <number>: <text>". Each file put in the inbox
folder becomes one incoming SMS from --sender, stamped with the time it was found, and is deleted.

    python3 stubs/gsm_modem.py --link /tmp/gsmgpi/modem --inbox /tmp/gsmgpi/inbox
"""
import argparse, os, select, sys, time, tty

parser = argparse.ArgumentParser()
parser.add_argument("--link", required=True, help="path of the serial port to create")
parser.add_argument("--inbox", required=True, help="folder whose files arrive as SMS")
parser.add_argument("--sender", default="+447700900123")
args = parser.parse_args()

master, slave = os.openpty()
tty.setraw(slave)
if os.path.lexists(args.link):
    os.remove(args.link)
os.symlink(os.ttyname(slave), args.link)
os.makedirs(args.inbox, exist_ok=True)
print("GSM modem stand-in on", args.link, "inbox", args.inbox, flush=True)

messages = []   # [index, status, sender, stamp, text]
next_index = 1
sent = 0
buffer = b""
sms_number = None   # set while the text of an AT+CMGS is awaited


def reply(text):
    os.write(master, text.encode())


def command(line):
    global sms_number, sent
    upper = line.upper()
    if upper.startswith("AT+CMGS="):
        sms_number = line[8:].strip('"')
        reply("\r\n> ")
    elif upper.startswith("AT+CMGL"):
        out = ""
        for m in messages:
            if m[1] == "REC UNREAD" or "ALL" in upper:
                out += '+CMGL: %d,"%s","%s",,"%s"\r\n%s\r\n' % (m[0], m[1], m[2], m[3], m[4].replace("\n", "\r\n"))
                m[1] = "REC READ"
        reply(out + "\r\nOK\r\n")
    elif upper.startswith("AT+CMGD="):
        index, _, flag = line[8:].partition(",")
        messages[:] = [m for m in messages if not (m[0] == int(index) or (flag and flag != "0" and m[1] == "REC READ"))]
        reply("\r\nOK\r\n")
    elif upper in ("AT", "AT+CMGF=1", "ATE0"):
        reply("\r\nOK\r\n")
    else:
        reply("\r\nERROR\r\n")


while True:
    ready, _, _ = select.select([master], [], [], 0.5)
    if ready:
        buffer += os.read(master, 4096)
        while True:
            if sms_number is not None:
                end = buffer.find(b"\x1a")
                if end < 0:
                    break
                sent += 1
                print("SMS to %s: %s" % (sms_number, buffer[:end].decode(errors="replace")), flush=True)
                buffer = buffer[end + 1:]
                sms_number = None
                reply("\r\n+CMGS: %d\r\n\r\nOK\r\n" % sent)
            else:
                end = buffer.find(b"\r")
                if end < 0:
                    break
                line = buffer[:end].decode(errors="replace").strip()
                buffer = buffer[end + 1:]
                if line:
                    command(line)
    for name in sorted(os.listdir(args.inbox)):
        path = os.path.join(args.inbox, name)
        with open(path) as f:
            text = f.read().strip()
        os.remove(path)
        stamp = time.strftime("%y/%m/%d,%H:%M:%S+00")
        messages.append([next_index, "REC UNREAD", args.sender, stamp, text])
        print("SMS from %s: %s" % (args.sender, text), flush=True)
        next_index += 1
    sys.stdout.flush()
