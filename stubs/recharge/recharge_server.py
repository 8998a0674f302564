#!/usr/bin/env python3
"""Stand-in for the recharge web server that BeltaNia's login asks (the real one can't be had).

Listens on 127.0.0.1 (port from the first argument, else 8085 as in BeltaNia's App.config) and
serves the three addresses S1, S2 and SGrid as the paths /server1, /server2 and /grid. A request
carries ?mobileno=...&message=...; the answers come from an accounts file (accounts.txt beside
this file, or the second argument) of lines "mobile,PIN,balance".
"""
import os
import sys
from http.server import BaseHTTPRequestHandler, HTTPServer
from urllib.parse import parse_qs, urlsplit

PORT = int(sys.argv[1]) if len(sys.argv) > 1 else 8085
ACCOUNTS = sys.argv[2] if len(sys.argv) > 2 else os.path.join(os.path.dirname(os.path.abspath(__file__)), "accounts.txt")
PATHS = ("/server1", "/server2", "/grid")


def read_accounts():
    accounts = {}
    with open(ACCOUNTS, encoding="utf-8") as f:
        for line in f:
            parts = [p.strip() for p in line.split(",")]
            if len(parts) == 3 and parts[0]:
                accounts[parts[0]] = (parts[1], parts[2])
    return accounts


def answer(mobileno, message):
    account = read_accounts().get(mobileno)
    if account is None:
        return "False,Unknown mobile number " + mobileno
    words = message.split()
    if len(words) != 2 or words[0].lower() != "auth":
        return "False,Message not understood: " + message
    if words[1] != account[0]:
        return "False,Wrong PIN for " + mobileno
    return "True,Welcome " + mobileno + ",Your balance is " + account[1]


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        url = urlsplit(self.path)
        if url.path not in PATHS:
            self.send_error(404)
            return
        query = parse_qs(url.query)
        mobileno = query.get("mobileno", [""])[0]
        reply = answer(mobileno, query.get("message", [""])[0])
        print(f"{url.path} mobileno={mobileno} -> {reply.split(',')[0]}", flush=True)
        body = reply.encode("utf-8")
        self.send_response(200)
        self.send_header("Content-Type", "text/plain; charset=utf-8")
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def log_message(self, format, *args):
        pass


if __name__ == "__main__":
    print(f"recharge stand-in on http://127.0.0.1:{PORT} {' '.join(PATHS)}", flush=True)
    HTTPServer(("127.0.0.1", PORT), Handler).serve_forever()
