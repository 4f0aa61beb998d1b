#!/usr/bin/env python3
"""UPS rate service stand-in (not UPS): answers the quick-cost CGI request that clsShipCost.GetUpsCost
sends (GET .../qcostcgi.cgi?13_product=...&15_origPostal=...&19_destPostal=...&23_weight=...) with the
percent-delimited reply that it parses: field 0 ends with the result code (3 = success, 6 = invalid
request, message in field 6), field 10 holds the charge. The charge is computed from the service,
the zone between the two ZIP codes and the weight. Listens on 127.0.0.1:8081; nginx forwards to it.
"""
from http.server import BaseHTTPRequestHandler, HTTPServer
from urllib.parse import parse_qs, urlparse

BASE = {"1DA": 18.00, "2DA": 11.00, "3DS": 8.00, "GND": 5.00}   # charge per package by service
PER_POUND = {"1DA": 1.60, "2DA": 0.90, "3DS": 0.60, "GND": 0.30}


def quote(args):
    product = args.get("13_product", "")
    orig, dest, weight = args.get("15_origPostal", ""), args.get("19_destPostal", ""), args.get("23_weight", "")
    if product not in BASE:
        return "UPSOnLine6%%%s%%%%%%%%%%Invalid product code %s%%" % (product, product)
    if not (orig[:5].isdigit() and dest[:5].isdigit() and len(dest) >= 5):
        return "UPSOnLine6%%%s%%%s%%%%%s%%%%Invalid postal code%%" % (product, orig, dest)
    if not weight.isdigit() or not 0 < int(weight) <= 150:
        return "UPSOnLine6%%%s%%%s%%%%%s%%%%Invalid weight %s%%" % (product, orig, dest, weight)
    zone = 2 + min(6, abs(int(dest[:3]) - int(orig[:3])) // 100)
    base = BASE[product] + zone * 0.75
    extra = PER_POUND[product] * zone / 2 * int(weight)
    return "UPSOnLine3%%%s%%%s%%US%%%s%%US%%%03d%%%s%%%.2f%%%.2f%%%.2f%%End" % (
        product, orig[:5], dest[:5], zone, weight, base, extra, base + extra)


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        args = {k: v[0] for k, v in parse_qs(urlparse(self.path).query).items()}
        body = quote(args).encode()
        self.send_response(200)
        self.send_header("Content-Type", "text/plain")
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def log_message(self, *args):
        pass


if __name__ == "__main__":
    HTTPServer(("127.0.0.1", 8081), Handler).serve_forever()
