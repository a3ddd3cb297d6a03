#!/usr/bin/env python3
"""Stand-in for the online services that calneRel Social calls, over HTTPS on 127.0.0.1:443.

The host names in HOSTS are mapped to 127.0.0.1 in /etc/hosts by standins.sh, which also makes the
certificate authority that signs this server's certificate and has Mono trust it. Every image path
(.png, .jpg, .jpeg) answers a placeholder picture.
Usage: python3 stubs/services.py CERT KEY [port]
"""
import base64, struct, sys, zlib, ssl
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import urlparse

HOSTS = ["media.demo.example"]

JPEG = base64.b64decode("/9j/4AAQSkZJRgABAQAAAQABAAD/2wBDABALDA4MChAODQ4SERATGCgaGBYWGDEjJR0oOjM9PDkzODdASFxOQERXRTc4UG1RV19iZ2hnPk1xeXBkeFxlZ2P/wAALCABAAEABAREA/8QAFQABAQAAAAAAAAAAAAAAAAAAAAf/xAAUEAEAAAAAAAAAAAAAAAAAAAAA/9oACAEBAAA/AKAAAAAAAAAAAAAAAAAAAAAA/9k=")


def png(width, height, rgba=(120, 120, 120, 255)):
    """A plain picture of one colour, as PNG."""
    raw = b"".join(b"\x00" + bytes(rgba) * width for _ in range(height))
    chunk = lambda t, d: struct.pack(">I", len(d)) + t + d + struct.pack(">I", zlib.crc32(t + d) & 0xFFFFFFFF)
    return (b"\x89PNG\r\n\x1a\n" + chunk(b"IHDR", struct.pack(">IIBBBBB", width, height, 8, 6, 0, 0, 0))
            + chunk(b"IDAT", zlib.compress(raw)) + chunk(b"IEND", b""))


# Not square, so that a picture scaled into a square can be told apart from it.
PNG = png(64, 48)


class Handler(BaseHTTPRequestHandler):
    protocol_version = "HTTP/1.1"

    def reply(self, code, body, kind):
        data = body if isinstance(body, bytes) else body.encode("utf-8")
        self.send_response(code)
        self.send_header("Content-Type", kind)
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def do_GET(self):
        path = urlparse(self.path).path.lower()
        if path.endswith(".png"):
            return self.reply(200, PNG, "image/png")
        if path.endswith((".jpg", ".jpeg")):
            return self.reply(200, JPEG, "image/jpeg")
        self.reply(404, "Not Found", "text/plain")

    def log_message(self, *args):
        pass


if __name__ == "__main__":
    server = ThreadingHTTPServer(("127.0.0.1", int(sys.argv[3]) if len(sys.argv) > 3 else 443), Handler)
    context = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
    context.load_cert_chain(sys.argv[1], sys.argv[2])
    server.socket = context.wrap_socket(server.socket, server_side=True)
    server.serve_forever()
