# Stand-in for the outside quotes service the currency window asks (Webmoney.GetcurrencyLatest,
# a CSV of "CODE=X" quotes) and for the address cDetectInternet checks. It is an HTTP proxy on
# 127.0.0.1: point the program at it with http_proxy=http://127.0.0.1:PORT (Mono's HttpWebRequest
# honours it). Each quote is computed from rates.txt (units per EUR) as the code's units per USD.
# Start: python3 stubs/quotes/quotes.py [PORT]   (default: $QUOTES_PORT, else 8118)
import os, sys, time
from http.server import BaseHTTPRequestHandler, HTTPServer
from urllib.parse import urlsplit, parse_qs

RATES = {}
with open(os.path.join(os.path.dirname(os.path.abspath(__file__)), "rates.txt")) as f:
    for line in f:
        if line.strip() and not line.startswith("#"):
            code, value = line.split()
            RATES[code] = float(value)


def quote(symbol):
    # One line as the service gave it: symbol, last, date, time, change, open, high, low, volume.
    code = symbol[:-2] if symbol.endswith("=X") else symbol
    last = "%.6g" % (RATES[code] / RATES["USD"]) if code in RATES else "N/A"
    return '"%s",%s,"%s","5:00pm",N/A,N/A,N/A,N/A,0\r\n' % (symbol, last, time.strftime("%m/%d/%Y"))


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        url = urlsplit(self.path)
        if url.path == "/d/quotes.csv":
            symbols = ",".join(parse_qs(url.query).get("s", [])).split(",")
            body = "".join(quote(s) for s in symbols if s).encode("ascii")
            self.send_response(200)
        elif url.hostname == "m.yahoo.com":
            body = b"OK"
            self.send_response(200)
        else:
            body = b"Not found"
            self.send_response(404)
        self.send_header("Content-Type", "text/plain")
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)


if __name__ == "__main__":
    port = int(sys.argv[1] if len(sys.argv) > 1 else os.environ.get("QUOTES_PORT", "8118"))
    server = HTTPServer(("127.0.0.1", port), Handler)
    print("quotes stand-in on 127.0.0.1:%d" % server.server_port, flush=True)
    server.serve_forever()
