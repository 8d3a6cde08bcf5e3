#!/usr/bin/env python3
"""Stand-in for the program's web servers: Debian's python3 http.server serving www/ on
http://127.0.0.1:8080 (BASE URL of Calibrate.ini) and, given a certificate, on https port 443
(www.survey.example, the name the trouble report checks). Errors carry the standard reason
phrase ("404 Not Found"), and a request under /private/ without credentials is answered
401 Unauthorized."""
import functools, http.server, ssl, sys, threading

class Handler(http.server.SimpleHTTPRequestHandler):
    def send_error(self, code, message=None, explain=None):
        super().send_error(code, None, explain)

    def do_GET(self):
        if self.path.startswith("/private/") and "Authorization" not in self.headers:
            return self.send_error(401)
        super().do_GET()

def serve(port, root, cert=None):
    httpd = http.server.ThreadingHTTPServer(("127.0.0.1", port), functools.partial(Handler, directory=root))
    if cert:
        ctx = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
        ctx.load_cert_chain(cert[0], cert[1])
        httpd.socket = ctx.wrap_socket(httpd.socket, server_side=True)
    threading.Thread(target=httpd.serve_forever, daemon=True).start()

if __name__ == "__main__":
    root = sys.argv[1]
    serve(8080, root)
    if len(sys.argv) > 3:
        serve(443, root, (sys.argv[2], sys.argv[3]))
    threading.Event().wait()
