#!/usr/bin/env python3
"""Stand-in for the department web service http://department.example/api.

Serves GET /api/resources/ from the JSON file named on the command line (read anew on each
request), on 127.0.0.1 only; anything else gets 404. Clients reach it as an HTTP proxy
(http_proxy=http://127.0.0.1:PORT), so the request line may carry the whole address.

    python3 department_api.py FILE.json [PORT]      (PORT 0 or left out: a free one)

Prints "listening on 127.0.0.1:PORT" once it listens.
"""
import sys
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import urlsplit


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        if urlsplit(self.path).path != '/api/resources/':
            self.send_error(404)
            return
        try:
            with open(sys.argv[1], 'rb') as f:
                body = f.read()
        except OSError as e:
            self.send_error(500, str(e))
            return
        self.send_response(200)
        self.send_header('Content-Type', 'application/json; charset=utf-8')
        self.send_header('Content-Length', str(len(body)))
        self.end_headers()
        self.wfile.write(body)


server = ThreadingHTTPServer(('127.0.0.1', int(sys.argv[2]) if len(sys.argv) > 2 else 0), Handler)
print('listening on 127.0.0.1:%d' % server.server_address[1], flush=True)
server.serve_forever()
