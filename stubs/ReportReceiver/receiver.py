#!/usr/bin/env python3
# Stand-in for the error-report web page http://faq.example/X6/sendfailure.php that
# brabeDex.clsErrorHandler.SendCompleteErrorData calls (a GET through WELROLOR.Network.clsHTTP.GetHTTPSite).
# It takes the report fields from the query (exmessage, exnr, function, modul, exe, kd, trace),
# stores each report as a text file in the folder it is given and answers "sendok";
# when exmessage, exnr or trace is missing or empty it answers "error fields missing: ..." and stores nothing.
# Usage: python3 receiver.py REPORT_FOLDER [PORT]   (listens on 127.0.0.1, port 80 by default;
# /etc/hosts needs "127.0.0.1 faq.example").
import os, re, sys, time, urllib.parse
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

FIELDS = ["exmessage", "exnr", "function", "modul", "exe", "kd", "trace"]
REQUIRED = ["exmessage", "exnr", "trace"]
# clsHTTP joins the fields with a bare "&", while the values carry "&amp", "&lt" ... (clsHTTP.ReplaceNonHTML2HTML),
# so only an "&" that starts one of the known fields separates two fields.
SPLIT = re.compile("&(?=(?:%s)=)" % "|".join(FIELDS))


def to_text(value):
    # the reverse of clsHTTP.ReplaceNonHTML2HTML (like clsHTTP.ReplaceHTML2NonHTML), "&amp" last
    value = urllib.parse.unquote(value)
    for enc, plain in [("<br />", "\n"), ("&quot", '"'), ("&auml", "ä"), ("&uuml", "ü"), ("&ouml", "ö"),
                       ("&Auml", "Ä"), ("&Uuml", "Ü"), ("&Ouml", "Ö"), ("&lt", "<"), ("&gt", ">"), ("&amp", "&")]:
        value = value.replace(enc, plain)
    return value


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        path, _, query = self.path.partition("?")
        fields = {}
        for part in SPLIT.split(query) if query else []:
            name, _, value = part.partition("=")
            fields[name] = to_text(value)
        missing = [f for f in REQUIRED if not fields.get(f)]
        if not path.endswith("/sendfailure.php"):
            self.answer(404, "error unknown page")
        elif missing:
            self.answer(200, "error fields missing: " + ",".join(missing))
        else:
            name = os.path.join(self.server.folder, "report_%s_%d.txt" % (time.strftime("%Y%m%d_%H%M%S"), time.time_ns()))
            with open(name, "w", encoding="utf-8") as f:
                for field in FIELDS:
                    f.write("[%s]\n%s\n" % (field, fields.get(field, "")))
            self.answer(200, "sendok")

    def answer(self, code, text):
        body = text.encode("utf-8")
        self.send_response(code)
        self.send_header("Content-Type", "text/plain; charset=utf-8")
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)


if __name__ == "__main__":
    folder = sys.argv[1]
    os.makedirs(folder, exist_ok=True)
    server = ThreadingHTTPServer(("127.0.0.1", int(sys.argv[2]) if len(sys.argv) > 2 else 80), Handler)
    server.folder = folder
    server.serve_forever()
