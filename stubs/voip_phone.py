#!/usr/bin/env python3
"""Stand-in for a VoIP phone, not a real one: a telnet server on 127.0.0.1, port 23, that asks "login:"
and "Password:", then answers each command with that command's reply from a transcript file, and closes
the link on "Quit". Each command it gets is printed.

In the transcript each reply follows a line "=== <command>"; the reply of "=== welcome" follows the
password. Replies are sent as they stand: lines ending in CR LF, then the prompt.

    python3 stubs/voip_phone.py --transcript stubs/voip_phone_transcript.txt
"""
import argparse, socketserver

parser = argparse.ArgumentParser()
parser.add_argument("--transcript", required=True)
parser.add_argument("--port", type=int, default=23)
args = parser.parse_args()

replies = {}
with open(args.transcript, "rb") as f:
    for block in f.read().split(b"=== ")[1:]:
        command, _, reply = block.partition(b"\r\n")
        replies[command.decode()] = reply[:-2] if reply.endswith(b"\r\n") else reply


class Phone(socketserver.StreamRequestHandler):
    def handle(self):
        self.wfile.write(b"\r\nlogin: ")
        print("login:", self.rfile.readline().decode(errors="replace").strip(), flush=True)
        self.wfile.write(b"\r\nPassword: ")
        self.rfile.readline()
        self.wfile.write(replies["welcome"])
        for line in self.rfile:
            command = line.decode(errors="replace").strip()
            print("command:", command, flush=True)
            if command == "Quit":
                break
            self.wfile.write(replies.get(command, b"\r\nUnknown command\r\n[phone]> "))


socketserver.ThreadingTCPServer.allow_reuse_address = True
with socketserver.ThreadingTCPServer(("127.0.0.1", args.port), Phone) as server:
    print("VoIP phone stand-in on 127.0.0.1 port", args.port, flush=True)
    server.serve_forever()
