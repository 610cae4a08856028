#!/usr/bin/env python3
"""Stand-in for the EDD submit server: the edpSubmit SOAP web service (authenticateUser, sendBytes, sendBytesFinal
with an MD5 checksum) and an FTP server taking STOR uploads, on 127.0.0.1 only. Received files go to --store; each
final send is logged in <store>/received.log as "<name> <md5> OK|BAD". Stops after --timeout seconds.

    server.py --store DIR [--http 47611] [--ftp 47621] [--user name:password ...] [--timeout 120]
"""
import argparse, base64, hashlib, os, socket, socketserver, sys, threading, uuid
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

SOAP = "http://schemas.xmlsoap.org/soap/envelope/"
SVC = "urn:edpSubmit"
args = None
sessions = {}
lock = threading.Lock()


def log(name, digest, ok):
    with lock, open(os.path.join(args.store, "received.log"), "a") as f:
        f.write("%s %s %s\n" % (name, digest, "OK" if ok else "BAD"))


class Soap(BaseHTTPRequestHandler):
    def log_message(self, *a):
        pass

    def answer(self, status, body):
        data = ('<?xml version="1.0" encoding="utf-8"?><soap:Envelope xmlns:soap="%s"><soap:Body>%s</soap:Body>'
                '</soap:Envelope>' % (SOAP, body)).encode()
        self.send_response(status)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def fault(self, text):
        self.answer(500, "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>%s</faultstring></soap:Fault>" % text)

    def do_POST(self):
        call = ET.fromstring(self.rfile.read(int(self.headers["Content-Length"])))[0][0]
        method = call.tag.split("}")[1]
        arg = lambda n: call.findtext("{%s}%s" % (SVC, n)) or ""
        result = ""
        if method == "authenticateUser":
            if "%s:%s" % (arg("userName"), arg("password")) in args.user:
                result = uuid.uuid4().hex
                sessions[result] = bytearray()
        elif arg("token") not in sessions:
            return self.fault("Unknown token")
        elif method == "sendBytes":
            offset, count = int(arg("offset")), int(arg("count"))
            sessions[arg("token")] += base64.b64decode(arg("buffer"))[offset:offset + count]
        elif method == "sendBytesFinal":
            data = bytes(sessions.pop(arg("token")))
            digest = hashlib.md5(data).hexdigest()
            ok = digest == arg("checksum").lower()
            log(arg("fileName"), digest, ok)
            if not ok:
                return self.fault("Checksum mismatch")
            with open(os.path.join(args.store, os.path.basename(arg("fileName"))), "wb") as f:
                f.write(data)
            result = "OK"
        else:
            return self.fault("Unknown method " + method)
        self.answer(200, '<%sResponse xmlns="%s"><%sResult>%s</%sResult></%sResponse>' % (method, SVC, method, result, method, method))


class Ftp(socketserver.StreamRequestHandler):
    def reply(self, text):
        self.wfile.write((text + "\r\n").encode())

    def handle(self):
        self.reply("220 EDD submit FTP stand-in")
        passive = None
        while True:
            line = self.rfile.readline().decode(errors="replace").strip()
            if not line:
                return
            cmd, _, param = line.partition(" ")
            cmd = cmd.upper()
            if cmd == "USER":
                self.reply("331 Password required")
            elif cmd == "PASS":
                self.reply("230 Logged in")
            elif cmd == "PWD":
                self.reply('257 "/"')
            elif cmd in ("TYPE", "CWD", "OPTS", "MODE", "STRU"):
                self.reply("200 OK")
            elif cmd == "SYST":
                self.reply("215 UNIX Type: L8")
            elif cmd == "PASV":
                passive = socket.socket()
                passive.bind(("127.0.0.1", 0))
                passive.listen(1)
                port = passive.getsockname()[1]
                self.reply("227 Entering Passive Mode (127,0,0,1,%d,%d)" % (port // 256, port % 256))
            elif cmd == "STOR" and passive:
                self.reply("150 Opening data connection")
                conn, _ = passive.accept()
                data = bytearray()
                while chunk := conn.recv(65536):
                    data += chunk
                conn.close()
                passive.close()
                passive = None
                name = os.path.basename(param)
                with open(os.path.join(args.store, name), "wb") as f:
                    f.write(data)
                log(name, hashlib.md5(data).hexdigest(), True)
                self.reply("226 Transfer complete")
            elif cmd == "QUIT":
                self.reply("221 Bye")
                return
            else:
                self.reply("502 Not implemented")


class FtpServer(socketserver.ThreadingTCPServer):
    daemon_threads = True
    allow_reuse_address = True


def main():
    global args
    p = argparse.ArgumentParser()
    p.add_argument("--store", required=True)
    p.add_argument("--http", type=int, default=47611)
    p.add_argument("--ftp", type=int, default=47621)
    p.add_argument("--user", action="append", default=[])
    p.add_argument("--timeout", type=float, default=120)
    args = p.parse_args()
    os.makedirs(args.store, exist_ok=True)
    http = ThreadingHTTPServer(("127.0.0.1", args.http), Soap)
    http.daemon_threads = True
    ftp = FtpServer(("127.0.0.1", args.ftp), Ftp)
    for server in (http, ftp):
        threading.Thread(target=server.serve_forever, daemon=True).start()
    print("ready", flush=True)
    threading.Event().wait(args.timeout)


if __name__ == "__main__":
    main()
