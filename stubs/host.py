#!/usr/bin/env python3
"""Stand-in for the calneRel host program's HTTP API, the part calneRel Social uses.

GET /API/ answers the state XML; /API/?Function=SetText, SetImage, PauseRender, ResumeRender and
OverlayInput1In..OverlayInput4In change that state. A control on the same port changes it while it
runs:
  /control/add?type=GT&title=NAME&text=A.Text,B.Text&image=C.Source   adds an input (prints its key)
  /control/remove?title=NAME                                         removes inputs of that title
  /control/state                                                     the state as JSON
  /control/chat?name=NAME&text=TEXT&avatar=URL                       adds a line to the Zoom chat
GET /zoomchat answers the Zoom meeting's chat lines added so far.
Usage: python3 stubs/host.py [port]   (default 8088, on 127.0.0.1 only)
"""
import json, sys, threading, uuid
from datetime import datetime
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import urlparse, parse_qs
from xml.sax.saxutils import escape, quoteattr

lock = threading.Lock()
inputs = []                      # each: key, number, type, title, texts {name: value}, images {name: value}
overlays = {n: None for n in range(1, 5)}   # overlay number -> key of the input it shows
paused = set()
chats = []                       # the Zoom chat: id, received, name, avatar, text


def add_input(type_, title, texts=(), images=()):
    inp = {"key": str(uuid.uuid4()), "type": type_, "title": title,
           "texts": {t: "" for t in texts}, "images": {i: "" for i in images}}
    inputs.append(inp)
    return inp


add_input("GT", "Lower Third.gtzip", ["Headline.Text", "Description.Text", "Name.Text"], ["Avatar.Source", "Logo.Source"])
add_input("Xaml", "Social.xaml", ["Message", "FromName"], ["FromPhoto", "Background.Fill.Bitmap"])
add_input("Colour", "Black")


def state_xml():
    out = ["<vmix><version>27.0.0.49</version><edition>4K</edition><inputs>"]
    for n, inp in enumerate(inputs, 1):
        out.append('<input key=%s number="%d" type=%s title=%s state="Paused">%s' % (
            quoteattr(inp["key"]), n, quoteattr(inp["type"]), quoteattr(inp["title"]), escape(inp["title"])))
        for i, (name, value) in enumerate(inp["texts"].items()):
            out.append('<text index="%d" name=%s>%s</text>' % (i, quoteattr(name), escape(value)))
        for i, (name, value) in enumerate(inp["images"].items(), len(inp["texts"])):
            out.append('<image index="%d" name=%s>%s</image>' % (i, quoteattr(name), escape(value)))
        out.append("</input>")
    out.append("</inputs><overlays>")
    for number, key in overlays.items():
        shown = [str(n) for n, inp in enumerate(inputs, 1) if inp["key"] == key]
        out.append('<overlay number="%d">%s</overlay>' % (number, "".join(shown)))
    out.append("</overlays></vmix>")
    return "".join(out)


def zoom_chat_xml():
    out = ["<Chats>"]
    for c in chats:
        out.append("<Chat ID=\"%d\" Received=\"%s\" UserName=%s Avatar=%s>%s</Chat>" % (
            c["id"], c["received"], quoteattr(c["name"]), quoteattr(c["avatar"]), escape(c["text"])))
    out.append("</Chats>")
    return "".join(out)


def find_input(ref):
    for n, inp in enumerate(inputs, 1):
        if ref in (inp["key"], inp["title"], str(n)):
            return inp
    return None


def run_function(q):
    name = q.get("Function", [""])[0]
    inp = find_input(q.get("Input", [""])[0])
    if inp is None:
        return "Input not found"
    value = q.get("Value", [""])[0]
    if name in ("SetText", "SetImage"):
        fields = inp["texts"] if name == "SetText" else inp["images"]
        if "SelectedName" in q:
            field = q["SelectedName"][0]
        else:
            names = list(inp["texts"]) + list(inp["images"])
            index = int(q.get("SelectedIndex", ["-1"])[0])
            field = names[index] if 0 <= index < len(names) else None
        if field not in fields:
            return "Field not found"
        fields[field] = value
    elif name == "PauseRender":
        paused.add(inp["key"])
    elif name == "ResumeRender":
        paused.discard(inp["key"])
    elif name.startswith("OverlayInput") and name.endswith("In") and name[12:-2] in ("1", "2", "3", "4"):
        overlays[int(name[12:-2])] = inp["key"]
    else:
        return "Function not found"
    return "Function completed successfully."


def control(path, q):
    if path == "/control/add":
        split = lambda k: [s for s in q.get(k, [""])[0].split(",") if s]
        return add_input(q.get("type", ["GT"])[0], q.get("title", ["Title"])[0], split("text"), split("image"))["key"]
    if path == "/control/remove":
        title = q.get("title", [""])[0]
        inputs[:] = [i for i in inputs if i["title"] != title]
        return "removed"
    if path == "/control/chat":
        chats.append({"id": len(chats) + 1, "received": datetime.now().isoformat(timespec="seconds"),
                      "name": q.get("name", [""])[0], "text": q.get("text", [""])[0], "avatar": q.get("avatar", [""])[0]})
        return str(len(chats))
    if path == "/control/state":
        return json.dumps({"inputs": inputs, "overlays": overlays, "paused": sorted(paused)})
    return None


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        url = urlparse(self.path)
        q = parse_qs(url.query, keep_blank_values=True)
        with lock:
            if url.path.rstrip("/") == "/API" or url.path == "/api/":
                body, kind = (run_function(q) if "Function" in q else state_xml()), "text/xml"
            elif url.path == "/zoomchat":
                body, kind = zoom_chat_xml(), "text/xml"
            else:
                body, kind = control(url.path, q), "text/plain"
        if body is None:
            self.send_error(404)
            return
        data = body.encode("utf-8")
        self.send_response(200)
        self.send_header("Content-Type", kind + "; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def log_message(self, *args):
        pass


if __name__ == "__main__":
    port = int(sys.argv[1]) if len(sys.argv) > 1 else 8088
    ThreadingHTTPServer(("127.0.0.1", port), Handler).serve_forever()
