#!/usr/bin/python3
"""Stand-in for the form vendor's servers, on this machine only.

HTTP on 127.0.0.1:80 and FTP on 127.0.0.1:21 serve one folder tree (ROOT, the first argument,
default stubs/vendor/root): FTP's /www/download/... is HTTP's /download/....
  - /download/FenraVik/INSTALL.XML and __INSTALL.ZIP: the update check of the starter.
  - /download/Formulare/<form>.ZIP: a form packed by "Odeslat na WWW" (FTP upload, MDTM check).
  - /download/Formulare/<form>/<file>: a form's .jpg and .pdt files, listed by the two PHP answers,
    which are computed from that folder: chkformsnew.php answers "<form>|<newest file time>",
    getforms.php "name|size|..." ("" for a form the server lacks).
  - POST /vb_prg.php: recorded in ROOT/vb_prg.log.
FTP logins are the user names and passwords that the program sends; pyftpdlib does the protocol.
The host names the program uses are pointed at 127.0.0.1 in /etc/hosts when missing.
"""
import datetime
import http.server
import os
import sys
import threading
import urllib.parse

from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer

ROOT = os.path.abspath(sys.argv[1] if len(sys.argv) > 1 else os.path.join(os.path.dirname(__file__), "root"))
FORMS = os.path.join(ROOT, "www", "download", "Formulare")
HOSTS = "127.0.0.1 www.formsvendor.example files.forms.example"
USERS = [("YOUR_FTP_USER", "YOUR_FTP_PASSWORD"), ("<ftp-user>", "<ftp-password>")]


def form_files(form):
    folder = os.path.join(FORMS, os.path.basename(form))
    if not os.path.isdir(folder):
        return []
    return sorted(os.path.join(folder, name) for name in os.listdir(folder))


def chkformsnew(form):
    files = form_files(form)
    if not files:
        return ""
    newest = max(os.path.getmtime(name) for name in files)
    return form + "|" + datetime.datetime.fromtimestamp(newest).strftime("%Y%m%d%H%M%S")


def getforms(form):
    return "|".join(os.path.basename(name) + "|" + str(os.path.getsize(name)) for name in form_files(form))


class Http(http.server.BaseHTTPRequestHandler):
    def answer(self, code, body):
        self.send_response(code)
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def do_GET(self):
        url = urllib.parse.urlparse(self.path)
        form = urllib.parse.parse_qs(url.query).get("form", [""])[0]
        if url.path == "/php/chkformsnew.php":
            return self.answer(200, chkformsnew(form).encode())
        if url.path == "/php/getforms.php":
            return self.answer(200, getforms(form).encode())
        path = os.path.normpath(os.path.join(ROOT, "www", urllib.parse.unquote(url.path).replace("\\", "/").lstrip("/")))
        if path.startswith(os.path.join(ROOT, "www")) and os.path.isfile(path):
            with open(path, "rb") as f:
                return self.answer(200, f.read())
        self.answer(404, b"not found")

    def do_POST(self):
        with open(os.path.join(ROOT, "vb_prg.log"), "a") as log:
            log.write(datetime.datetime.now().isoformat() + " " + self.path + "\n")
        self.answer(200, b"OK")


def main():
    with open("/etc/hosts") as f:
        if "www.formsvendor.example" not in f.read():
            with open("/etc/hosts", "a") as hosts:
                hosts.write(HOSTS + "\n")
    os.makedirs(FORMS, exist_ok=True)
    os.makedirs(os.path.join(ROOT, "www", "download", "FenraVik"), exist_ok=True)
    authorizer = DummyAuthorizer()
    for user, password in USERS:
        authorizer.add_user(user, password, ROOT, perm="elradfmwMT")
    FTPHandler.authorizer = authorizer
    ftp = FTPServer(("127.0.0.1", 21), FTPHandler)
    web = http.server.ThreadingHTTPServer(("127.0.0.1", 80), Http)
    threading.Thread(target=ftp.serve_forever, daemon=True).start()
    print("vendor stand-in serving", ROOT, flush=True)
    web.serve_forever()


if __name__ == "__main__":
    main()
