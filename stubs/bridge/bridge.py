#!/usr/bin/python3
"""Stand-in for the maker's web bridge (the server behind DALSATIXHosting's URLs).

Reached as an HTTP proxy: requests come as GET http://bridge.dalsatix.example/dalsatix/bridge/...
  wc/getAccountWebsites/<lang>/<serial>/<key>   -> the account's websites (accounts.json)
  wcdemo/activatehostingtrial/<lang>/<code>     -> a trial site made from the code, kept while running
Answers are JSON with one member per line, as DALSATIXHosting reads them.
Run: python3 stubs/bridge/bridge.py [PORT]   (or BRIDGE_PORT; default 8089; 0 = any free port)
"""
import json, os, re, secrets, sys, time
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import unquote, urlsplit

DATA = json.load(open(os.path.join(os.path.dirname(os.path.abspath(__file__)), "accounts.json"), encoding="utf-8"))
TRIALS = {}


def websites(serial, key):
    for acc in DATA["accounts"]:
        if acc["serial"] == serial and acc["key"] == key:
            return acc["websites"]
    return None


def trial(code):
    if not re.fullmatch(r"[a-z0-9][a-z0-9-]{2,30}", code):
        return None
    if code not in TRIALS:
        TRIALS[code] = {code: {"subdomain": code, "host": DATA["trial"]["host"], "username": "trial_" + code,
                               "password": secrets.token_hex(4), "folder": DATA["trial"]["folder"] + "/" + code,
                               "created_date": time.strftime("%d-%m-%Y %H:%M:%S")}}
    return TRIALS[code]


class Bridge(BaseHTTPRequestHandler):
    def do_GET(self):
        parts = [unquote(p) for p in urlsplit(self.path).path.split("/") if p]
        if parts[:4] == ["dalsatix", "bridge", "wc", "getAccountWebsites"] and len(parts) == 7:
            sites, fault = websites(parts[5], parts[6]), "account"
        elif parts[:4] == ["dalsatix", "bridge", "wcdemo", "activatehostingtrial"] and len(parts) == 6:
            sites, fault = trial(parts[5]), "code"
        else:
            return self.send_error(404)
        answer = {"dalsatix.request": {"action": parts[3], "lang": parts[4]}, "success": sites is not None}
        if sites is None:
            answer["message"] = DATA["messages"].get(parts[4], DATA["messages"]["en"])[fault]
        else:
            answer.update(sites)
        body = json.dumps(answer, indent=1).encode()
        self.send_response(200)
        self.send_header("Content-Type", "application/json; charset=utf-8")
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def log_message(self, *args):
        pass


if __name__ == "__main__":
    port = int(sys.argv[1] if len(sys.argv) > 1 else os.environ.get("BRIDGE_PORT", "8089"))
    server = ThreadingHTTPServer(("127.0.0.1", port), Bridge)
    print("bridge listening on 127.0.0.1:%d" % server.server_address[1], flush=True)
    server.serve_forever()
