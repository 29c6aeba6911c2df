#!/usr/bin/env python3
"""Stand-in for the planet statistics server that Data > Planet count reads.

It listens on 127.0.0.1 only and answers as the HTTP proxy that the program is pointed at
through http_proxy. The statistics XML is computed from a catalogue in the program's
exodata/keigai.csv format, whose last row is taken as the latest planet; the thumbnail of that
planet is served from the images folder.

    python3 stubs/planetstats.py CATALOGUE IMAGES [PORT]
"""
import csv
import os
import sys
from http.server import BaseHTTPRequestHandler, HTTPServer
from urllib.parse import urlsplit

# Planets of at most ten Earth masses, in Jupiter masses, count as Earth-class.
EARTH_CLASS_MJ = 10 * 0.003146


def statistics(catalogue):
    with open(catalogue, newline="", encoding="utf-8") as f:
        rows = list(csv.DictReader(f))
    # The star is the planet's name less its letter, as the program takes it.
    stars = {r["Name"][:-1].strip(): r for r in rows}
    latest = rows[-1]
    tags = [
        ("planetcount", len(rows)),
        ("starcount", len(stars)),
        ("mpscount", sum(1 for r in stars.values() if int(r["Planets"]) > 1)),
        ("earthcount", sum(1 for r in rows if r["M [jup]"] != "-" and float(r["M [jup]"]) <= EARTH_CLASS_MJ)),
        ("lpname", latest["Name"]),
        ("lpdistance", latest["Dist [ly]"]),
        ("lpsize", latest["M [jup]"]),
        ("lpsizecomp", "Jupiter"),
        ("lporbit", latest["Period [d]"]),
        ("lpimagethm", latest["Image"]),
    ]
    body = "".join("<%s>%s</%s>" % (t, v, t) for t, v in tags)
    return ('<?xml version="1.0"?>\n<planetstats>%s</planetstats>\n' % body).encode("utf-8")


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        path = urlsplit(self.path).path
        if path.endswith("/planetstats.cfm"):
            self.reply(200, "text/xml", statistics(self.server.catalogue))
        elif path.startswith("/atlas/images/"):
            file = os.path.join(self.server.images, os.path.basename(path))
            if os.path.isfile(file):
                with open(file, "rb") as f:
                    self.reply(200, "image/jpeg", f.read())
            else:
                self.reply(404, "text/plain", b"not found")
        else:
            self.reply(404, "text/plain", b"not found")

    def reply(self, code, kind, body):
        self.send_response(code)
        self.send_header("Content-Type", kind)
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)


def main():
    server = HTTPServer(("127.0.0.1", int(sys.argv[3]) if len(sys.argv) > 3 else 8642), Handler)
    server.catalogue, server.images = sys.argv[1], sys.argv[2]
    server.serve_forever()


if __name__ == "__main__":
    main()
