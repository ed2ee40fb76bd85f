#!/usr/bin/env python3
"""Serves one folder over HTTP, or HTTPS when a certificate and key are given.

Used by stubs/server/start. Usage: serve.py FOLDER PORT [CERT KEY]
Binds 127.0.0.1 only. SimpleHTTPRequestHandler sends Content-Length, so clients can show
download progress.
"""
import functools
import http.server
import ssl
import sys

folder, port = sys.argv[1], int(sys.argv[2])
handler = functools.partial(http.server.SimpleHTTPRequestHandler, directory=folder)
server = http.server.ThreadingHTTPServer(("127.0.0.1", port), handler)
if len(sys.argv) > 4:
    context = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
    context.load_cert_chain(sys.argv[3], sys.argv[4])
    # The handshake then runs in the request's thread, not in accept(), so one slow client
    # does not hold up the others.
    server.socket = context.wrap_socket(server.socket, server_side=True, do_handshake_on_connect=False)
server.serve_forever()
