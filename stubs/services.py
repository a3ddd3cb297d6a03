#!/usr/bin/env python3
"""Stand-in for the online services that calneRel Social calls, over HTTPS on 127.0.0.1:443.

The host names in HOSTS are mapped to 127.0.0.1 in /etc/hosts by standins.sh, which also makes the
certificate authority that signs this server's certificate and has Mono trust it. Every picture path
(.png, .jpg, .jpeg, /picture) answers a placeholder picture. The services keep what the control
(plain HTTP on 127.0.0.1:7443) gives them and answer from that:
  /twitch/token?token=T&login=L                 a Twitch login and its token
  /twitch/chat?channel=C&login=L&name=N&text=X  a chat line from viewer L (display name N)
  /facebook/page?user_token=U&id=P&name=N&token=T   a page that user token U manages
  /facebook/post?page=P&id=ID&message=M         a post of page P (its ID is P_ID)
  /facebook/comment?post=P_ID&from=N&message=M&photo=1   a comment on a post
  /youtube/token?token=T                        a YouTube access token
  /youtube/broadcast?token=T&id=B&title=X&chat=C   an active broadcast of token T's channel
  /youtube/message?chat=C&name=N&text=X&type=textMessageEvent   a live chat message
  /bluesky/post?handle=H&name=N&text=X&image=1  a post
Usage: python3 stubs/services.py CERT KEY [port [control port]]
"""
import base64, hashlib, itertools, json, struct, sys, threading, zlib, ssl
from datetime import datetime, timezone
from urllib.parse import urlparse, parse_qs
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

HOSTS = ["media.demo.example", "id.twitch.tv", "api.twitch.tv", "irc-ws.chat.twitch.tv", "graph.facebook.com",
         "streaming-graph.facebook.com", "www.googleapis.com", "public.api.bsky.app", "cdn.bsky.app"]

JPEG = base64.b64decode("/9j/4AAQSkZJRgABAQAAAQABAAD/2wBDABALDA4MChAODQ4SERATGCgaGBYWGDEjJR0oOjM9PDkzODdASFxOQERXRTc4UG1RV19iZ2hnPk1xeXBkeFxlZ2P/wAALCABAAEABAREA/8QAFQABAQAAAAAAAAAAAAAAAAAAAAf/xAAUEAEAAAAAAAAAAAAAAAAAAAAA/9oACAEBAAA/AKAAAAAAAAAAAAAAAAAAAAAA/9k=")


def png(width, height, rgba=(120, 120, 120, 255)):
    """A plain picture of one colour, as PNG."""
    raw = b"".join(b"\x00" + bytes(rgba) * width for _ in range(height))
    chunk = lambda t, d: struct.pack(">I", len(d)) + t + d + struct.pack(">I", zlib.crc32(t + d) & 0xFFFFFFFF)
    return (b"\x89PNG\r\n\x1a\n" + chunk(b"IHDR", struct.pack(">IIBBBBB", width, height, 8, 6, 0, 0, 0))
            + chunk(b"IDAT", zlib.compress(raw)) + chunk(b"IEND", b""))


# Not square, so that a picture scaled into a square can be told apart from it.
PNG = png(64, 48)



changed = threading.Condition()          # held for every change, notified after each
ids = itertools.count(1)
twitch = {"tokens": {}, "names": {}, "sockets": []}     # sockets: (channel, send)
facebook = {"users": {}, "pages": {}, "posts": {}, "comments": {}}
youtube = {"tokens": set(), "broadcasts": {}, "messages": {}}     # broadcasts by token
bluesky = []


def now():
    return datetime.now(timezone.utc)


def arg(q, name, default=""):
    return q.get(name, [default])[0]


def control(path, q):
    """The control's changes; answers what it made, or None for an unknown path."""
    with changed:
        if path == "/twitch/token":
            twitch["tokens"][arg(q, "token")] = arg(q, "login")
        elif path == "/twitch/chat":
            login = arg(q, "login")
            twitch["names"][login] = arg(q, "name", login)
            line = ":%s!%s@%s.tmi.twitch.tv PRIVMSG #%s :%s" % (login, login, login, arg(q, "channel").lower(), arg(q, "text"))
            for channel, send in list(twitch["sockets"]):
                if channel == arg(q, "channel").lower():
                    send(line)
        elif path == "/facebook/page":
            facebook["users"].setdefault(arg(q, "user_token"), []).append(arg(q, "id"))
            facebook["pages"][arg(q, "id")] = {"id": arg(q, "id"), "name": arg(q, "name"), "access_token": arg(q, "token")}
        elif path == "/facebook/post":
            post_id = arg(q, "page") + "_" + arg(q, "id")
            facebook["posts"][post_id] = {"id": post_id, "message": arg(q, "message"), "created_time": now().strftime("%Y-%m-%dT%H:%M:%S+0000")}
        elif path == "/facebook/comment":
            n = next(ids)
            c = {"id": "%s_%d" % (arg(q, "post"), n), "from": {"id": "u%d" % n, "name": arg(q, "from")},
                 "message": arg(q, "message"), "created_time": now().strftime("%Y-%m-%dT%H:%M:%S+0000")}
            if arg(q, "photo"):
                c["attachment"] = {"media": {"image": {"src": "https://graph.facebook.com/photos/%d.jpg" % n}}}
            facebook["comments"].setdefault(arg(q, "post"), []).append(c)
        elif path == "/youtube/token":
            youtube["tokens"].add(arg(q, "token"))
        elif path == "/youtube/broadcast":
            youtube["broadcasts"].setdefault(arg(q, "token"), []).append({"id": arg(q, "id"), "snippet": {"title": arg(q, "title"), "liveChatId": arg(q, "chat")},
                                          "status": {"privacyStatus": "public", "lifeCycleStatus": "live"}})
        elif path == "/youtube/message":
            n = next(ids)
            youtube["messages"].setdefault(arg(q, "chat"), []).append({
                "id": "LCC.%d-%s" % (n, arg(q, "chat")),
                "snippet": {"type": arg(q, "type", "textMessageEvent"), "displayMessage": arg(q, "text"), "publishedAt": arg(q, "at", now().isoformat())},
                "authorDetails": {"displayName": arg(q, "name"), "profileImageUrl": "https://www.googleapis.com/avatars/%d.jpg" % n}})
        elif path == "/bluesky/post":
            n = next(ids)
            handle = arg(q, "handle")
            post = {"uri": "at://did:plc:%s/app.bsky.feed.post/%d" % (handle.split(".")[0], n), "cid": "cid%d" % n,
                    "author": {"handle": handle, "displayName": arg(q, "name"), "avatar": "https://cdn.bsky.app/img/avatar/%s.jpg" % handle},
                    "record": {"$type": "app.bsky.feed.post", "text": arg(q, "text"), "createdAt": now().isoformat()}}
            if arg(q, "image"):
                post["embed"] = {"$type": "app.bsky.embed.images#view", "images": [{"fullsize": "https://cdn.bsky.app/img/feed_fullsize/%d.jpg" % n}]}
            bluesky.insert(0, post)
        else:
            return None
        changed.notify_all()
        return "ok"


def graph_error(message, code=190):
    return 400, {"error": {"message": message, "type": "OAuthException", "code": code}}


def graph(path, q):
    """graph.facebook.com/v15.0/...: the pages of a user token, a page's posts and a post's comments."""
    token = arg(q, "access_token")
    parts = path.strip("/").split("/")[1:]
    pages = facebook["pages"]
    page_tokens = {p["access_token"] for p in pages.values()}
    if parts == ["me", "accounts"]:
        if token not in facebook["users"]:
            return graph_error("Invalid OAuth access token.")
        return 200, {"data": [pages[p] for p in facebook["users"][token]]}
    if token not in page_tokens:
        return graph_error("Invalid OAuth access token.")
    if len(parts) == 2 and parts[1] == "posts" and parts[0] in pages:
        return 200, {"data": [p for p in facebook["posts"].values() if p["id"].startswith(parts[0] + "_")][::-1]}
    if len(parts) == 2 and parts[1] == "comments":
        return 200, {"data": comments_of(parts[0])[::-1]}
    return graph_error("Unsupported get request.", 100)


def comments_of(post):
    """A post's comments by its PageID_PostID or by its post ID alone."""
    return [c for key, l in facebook["comments"].items() if post in (key, key.split("_")[-1]) for c in l]


def youtube_api(path, q, headers):
    token = headers.get("Authorization", "").replace("Bearer ", "", 1)
    if token not in youtube["tokens"]:
        return 401, {"error": {"code": 401, "message": "Request had invalid authentication credentials."}}
    if path == "/youtube/v3/liveBroadcasts":
        active = youtube["broadcasts"].get(token, []) if arg(q, "broadcastStatus") == "active" else []
        return 200, {"pageInfo": {"totalResults": len(active)}, "items": active}
    if path == "/youtube/v3/liveChat/messages":
        return 200, {"items": youtube["messages"].get(arg(q, "liveChatId"), [])}
    return 404, {"error": {"code": 404, "message": "Not Found"}}


def bluesky_api(path, q):
    if path == "/xrpc/app.bsky.feed.searchPosts":
        words = arg(q, "q").lower()
        return 200, {"posts": [p for p in bluesky if words in p["record"]["text"].lower()]}
    if path == "/xrpc/app.bsky.feed.getAuthorFeed":
        actor = arg(q, "actor").lstrip("@")
        return 200, {"feed": [{"post": p} for p in bluesky if p["author"]["handle"] == actor]}
    return 400, {"error": "InvalidRequest", "message": "Unknown method"}


class Handler(BaseHTTPRequestHandler):
    protocol_version = "HTTP/1.1"

    def reply(self, code, body, kind="application/json"):
        if isinstance(body, (dict, list)):
            body = json.dumps(body)
        data = body if isinstance(body, bytes) else body.encode("utf-8")
        self.send_response(code)
        self.send_header("Content-Type", kind)
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def do_GET(self):
        url = urlparse(self.path)
        path, q = url.path, parse_qs(url.query, keep_blank_values=True)
        host = (self.headers.get("Host") or "").split(":")[0]
        if path.lower().endswith(".png") or path.endswith("/picture"):
            return self.reply(200, PNG, "image/png")
        if path.lower().endswith((".jpg", ".jpeg")):
            return self.reply(200, JPEG, "image/jpeg")
        with changed:
            if host == "irc-ws.chat.twitch.tv" and self.headers.get("Upgrade", "").lower() == "websocket":
                return self.twitch_chat()
            if host == "id.twitch.tv" and path == "/oauth2/validate":
                login = twitch["tokens"].get(self.headers.get("Authorization", "").replace("OAuth ", "", 1))
                if login is None:
                    return self.reply(401, {"status": 401, "message": "invalid access token"})
                return self.reply(200, {"client_id": "standin", "login": login, "scopes": ["chat:read"], "expires_in": 3600})
            if host == "api.twitch.tv" and path == "/helix/users":
                if self.headers.get("Authorization", "").replace("Bearer ", "", 1) not in twitch["tokens"]:
                    return self.reply(401, {"error": "Unauthorized", "status": 401, "message": "Invalid OAuth token"})
                login = arg(q, "login")
                users = [{"id": login, "login": login, "display_name": twitch["names"][login],
                          "profile_image_url": "https://api.twitch.tv/images/%s.png" % login}] if login in twitch["names"] else []
                return self.reply(200, {"data": users})
            if host == "graph.facebook.com":
                return self.reply(*graph(path, q))
            if host == "streaming-graph.facebook.com":
                return self.live_comments(path, q)
            if host == "www.googleapis.com":
                return self.reply(*youtube_api(path, q, self.headers))
            if host == "public.api.bsky.app":
                return self.reply(*bluesky_api(path, q))
        self.reply(404, "Not Found", "text/plain")

    def live_comments(self, path, q):
        """Server-sent events: each comment added to the post while the stream is open."""
        post = path.strip("/").split("/")[0]
        if arg(q, "access_token") not in {p["access_token"] for p in facebook["pages"].values()}:
            return self.reply(*graph_error("Invalid OAuth access token."))
        sent = len(comments_of(post))
        self.send_response(200)
        self.send_header("Content-Type", "text/event-stream")
        self.send_header("Connection", "close")
        self.end_headers()
        self.close_connection = True
        try:
            while True:
                for c in comments_of(post)[sent:]:
                    self.wfile.write(("data: %s\n\n" % json.dumps(c)).encode("utf-8"))
                    sent += 1
                self.wfile.flush()
                changed.wait(1)
        except OSError:
            pass

    def twitch_chat(self):
        """Twitch chat's IRC over a WebSocket, one line a text frame."""
        accept = base64.b64encode(hashlib.sha1((self.headers["Sec-WebSocket-Key"] + "258EAFA5-E914-47DA-95CA-C5AB0DC85B11").encode()).digest())
        self.send_response(101)
        self.send_header("Upgrade", "websocket")
        self.send_header("Connection", "Upgrade")
        self.send_header("Sec-WebSocket-Accept", accept.decode())
        self.end_headers()
        self.close_connection = True
        lock = threading.Lock()

        def send(line):
            data = line.encode("utf-8")
            head = bytes([0x81, len(data)]) if len(data) < 126 else bytes([0x81, 126]) + struct.pack(">H", len(data))
            with lock:
                self.wfile.write(head + data)
                self.wfile.flush()

        token, login, joined = None, None, []
        changed.release()
        try:
            while True:
                b0, b1 = self.rfile.read(2)
                size = b1 & 0x7F
                if size == 126:
                    size = struct.unpack(">H", self.rfile.read(2))[0]
                elif size == 127:
                    size = struct.unpack(">Q", self.rfile.read(8))[0]
                mask = self.rfile.read(4) if b1 & 0x80 else bytes(4)
                payload = bytes(c ^ mask[i % 4] for i, c in enumerate(self.rfile.read(size)))
                if b0 & 0x0F == 8:
                    break
                for line in payload.decode("utf-8").splitlines():
                    word, _, rest = line.partition(" ")
                    if word == "PASS":
                        token = rest.replace("oauth:", "", 1)
                    elif word == "NICK":
                        login = rest
                    elif word == "PING":
                        send("PONG :tmi.twitch.tv")
                    elif word == "JOIN" and twitch["tokens"].get(token) == login:
                        with changed:
                            twitch["sockets"].append((rest[1:].lower(), send))
                            joined.append((rest[1:].lower(), send))
                        send(":%s!%s@%s.tmi.twitch.tv JOIN %s" % (login, login, login, rest))
        except (OSError, ValueError):
            pass
        finally:
            changed.acquire()
            for j in joined:
                twitch["sockets"].remove(j)

    def log_message(self, *args):
        pass


class Control(BaseHTTPRequestHandler):
    def do_GET(self):
        url = urlparse(self.path)
        body = control(url.path, parse_qs(url.query, keep_blank_values=True))
        self.send_response(200 if body else 404)
        self.end_headers()
        self.wfile.write((body or "Not Found").encode())

    def log_message(self, *args):
        pass


if __name__ == "__main__":
    server = ThreadingHTTPServer(("127.0.0.1", int(sys.argv[3]) if len(sys.argv) > 3 else 443), Handler)
    context = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
    context.load_cert_chain(sys.argv[1], sys.argv[2])
    server.socket = context.wrap_socket(server.socket, server_side=True)
    control_server = ThreadingHTTPServer(("127.0.0.1", int(sys.argv[4]) if len(sys.argv) > 4 else 7443), Control)
    threading.Thread(target=control_server.serve_forever, daemon=True).start()
    server.serve_forever()
