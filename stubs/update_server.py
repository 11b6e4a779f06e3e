#!/usr/bin/env python3
"""Stand-in for the update server (a small stub, not the real server).

Serves the files of a folder on 127.0.0.1: a GET for any URL, also a proxy-form request with an
absolute URL, is answered with the file at the URL's path below the folder, or 404.
JalvaTec reaches it through http_proxy=http://127.0.0.1:PORT.
Usage: python3 stubs/update_server.py FOLDER PORT
"""
import http.server, os, posixpath, sys, urllib.parse

ROOT = os.path.abspath(sys.argv[1])


class Handler(http.server.BaseHTTPRequestHandler):
    def do_GET(self):
        path = posixpath.normpath(urllib.parse.unquote(urllib.parse.urlsplit(self.path).path)).lstrip('/')
        file = os.path.join(ROOT, path)
        if path.startswith('..') or not os.path.isfile(file):
            self.send_error(404)
            return
        with open(file, 'rb') as f:
            data = f.read()
        self.send_response(200)
        self.send_header('Content-Type', 'application/octet-stream')
        self.send_header('Content-Length', str(len(data)))
        self.end_headers()
        self.wfile.write(data)


http.server.ThreadingHTTPServer(('127.0.0.1', int(sys.argv[2])), Handler).serve_forever()
