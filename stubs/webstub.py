#!/usr/bin/env python3
"""Stand-in for checkip.dyndns.com and the dynamic-DNS providers' update servers, which this machine cannot reach.
It is reached as an HTTP proxy, http_proxy=http://127.0.0.1:PORT, so the program's URLs stay as they are.
  checkip.dyndns.com: answers the caller's own address, as this server sees the connection.
  any other host: an update server, over https only (CONNECT through the proxy; a plain http call gets 403).
  It asks for Basic credentials, checks them against WEBSTUB_ACCOUNTS (user:password lines; default
  stubs/accounts) and records host name and address in WEBSTUB_RECORDS (host address lines; default
  /tmp/webstub-records), answering good ADDRESS, nochg ADDRESS or badauth.
  Its certificates are made with openssl in WEBSTUB_TLS (default /tmp/webstub-tls), signed by ca.pem there, which
  the caller must trust: for Mono, cert-sync --user WEBSTUB_TLS/ca.pem.
Usage: webstub.py [PORT]  (default 8399)"""
import base64, os, ssl, subprocess, sys
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, urlsplit

ACCOUNTS = os.environ.get("WEBSTUB_ACCOUNTS", os.path.join(os.path.dirname(os.path.abspath(__file__)), "accounts"))
RECORDS = os.environ.get("WEBSTUB_RECORDS", "/tmp/webstub-records")
TLS = os.environ.get("WEBSTUB_TLS", "/tmp/webstub-tls")


def certificate(name, *signer):
    """Makes, once, a key and certificate for name in one file under TLS, signed by ca.pem or, for the CA, itself.
    The pid in the subject keeps a new CA from taking the place of an older one in a trust store kept by subject."""
    path = os.path.join(TLS, name + ".pem")
    if not os.path.exists(path):
        os.makedirs(TLS, exist_ok=True)
        subprocess.run(["openssl", "req", "-x509", "-newkey", "rsa:2048", "-nodes", "-days", "3650", "-subj",
                        "/O=webstub %d/CN=%s" % (os.getpid(), name), "-keyout", path, "-out", path, *signer], check=True, capture_output=True)
    return path


def read_pairs(path, sep):
    if not os.path.exists(path):
        return {}
    with open(path) as f:
        return dict(line.strip().split(sep, 1) for line in f if sep in line and not line.startswith("#"))


class Handler(BaseHTTPRequestHandler):
    tls = False

    def do_CONNECT(self):
        host = self.path.split(":")[0]
        context = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
        context.load_cert_chain(certificate(host, "-CA", certificate("ca"), "-addext", "subjectAltName=DNS:" + host))
        self.send_response(200)
        self.end_headers()
        self.connection = context.wrap_socket(self.connection, server_side=True)
        self.rfile, self.wfile, self.tls = self.connection.makefile("rb"), self.connection.makefile("wb"), True
        self.close_connection = False

    def answer(self, code, text):
        body = text.encode()
        self.send_response(code)
        if code == 401:
            self.send_header("WWW-Authenticate", 'Basic realm="update"')
        self.send_header("Content-Type", "text/html" if code == 200 else "text/plain")
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def do_GET(self):
        url = urlsplit(self.path)
        if url.hostname == "checkip.dyndns.com":
            return self.answer(200, "<html><head><title>Current IP Check</title></head>"
                                    "<body>Current IP Address: %s</body></html>" % self.client_address[0])
        if not self.tls:
            return self.answer(403, "https only")
        auth = self.headers.get("Authorization", "")
        if not auth.startswith("Basic "):
            return self.answer(401, "")
        user, _, password = base64.b64decode(auth[6:]).decode().partition(":")
        if read_pairs(ACCOUNTS, ":").get(user) != password:
            return self.answer(200, "badauth")
        query = parse_qs(url.query)
        host = (query.get("hostname") or query.get("host"))[0]
        address = (query.get("myip") or query.get("dnsto") or query.get("ip"))[0]
        records = read_pairs(RECORDS, " ")
        if records.get(host) == address:
            return self.answer(200, "nochg " + address)
        records[host] = address
        with open(RECORDS, "w") as f:
            f.writelines("%s %s\n" % pair for pair in records.items())
        self.answer(200, "good " + address)


if __name__ == "__main__":
    certificate("ca")
    ThreadingHTTPServer(("127.0.0.1", int(sys.argv[1]) if len(sys.argv) > 1 else 8399), Handler).serve_forever()
