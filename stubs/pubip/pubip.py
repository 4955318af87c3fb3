#!/usr/bin/python3
"""Stand-in for the public-address web service (Dalritia's get_pub_ip, setting pub_ip_service).

An HTTP server (Python's standard library) on 127.0.0.1 that answers any GET with the caller's
address as plain text, as such services do. Usage: pubip.py PORT
"""
import http.server
import sys


class Handler(http.server.BaseHTTPRequestHandler):
    def do_GET(self):
        body = self.client_address[0].encode()
        self.send_response(200)
        self.send_header("Content-Type", "text/plain")
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)


http.server.ThreadingHTTPServer(("127.0.0.1", int(sys.argv[1])), Handler).serve_forever()
