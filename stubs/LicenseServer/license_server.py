#!/usr/bin/env python3
"""Stand-in for the vendor's licence server (OnlineValidation web service and activation-code page).

It answers the SOAP call OnlineValidation of 006's OnlineValidationWS proxy, always with Success False
and one error text, and answers the activation-code request page with a page that issues no code.
It never grants a licence.  Usage: python3 license_server.py [port]   (default 8731, on 127.0.0.1);
006's App.config setting ONLINE_VALIDATION_SERVER points at it (127.0.0.1:8731).
"""
import sys
from http.server import BaseHTTPRequestHandler, HTTPServer

NS = "http://tempuri.org/MELRANIX_OnlineValidation/Service1"
REFUSAL = "The activation code is not valid: this licence server grants no licence."

RESPONSE = f"""<?xml version="1.0" encoding="utf-8"?>
<soap:Envelope xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/" xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance" xmlns:xsd="http://www.w3.org/2001/XMLSchema">
  <soap:Body>
    <OnlineValidationResponse xmlns="{NS}">
      <OnlineValidationResult>
        <Success>false</Success>
        <IsExpired>false</IsExpired>
        <Errors><anyType xsi:type="xsd:string">{REFUSAL}</anyType></Errors>
      </OnlineValidationResult>
    </OnlineValidationResponse>
  </soap:Body>
</soap:Envelope>
"""

PAGE = "<html><body><p>No activation code is issued here.</p></body></html>"


class Handler(BaseHTTPRequestHandler):
    def _send(self, status, body, ctype):
        data = body.encode("utf-8")
        self.send_response(status)
        self.send_header("Content-Type", ctype)
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def do_POST(self):
        self.rfile.read(int(self.headers.get("Content-Length") or 0))
        if "OnlineValidation" in self.headers.get("SOAPAction", ""):
            self._send(200, RESPONSE, "text/xml; charset=utf-8")
        else:
            self._send(404, "", "text/plain")

    def log_message(self, *args):
        pass

    def do_GET(self):
        self._send(200, PAGE, "text/html; charset=utf-8")


if __name__ == "__main__":
    port = int(sys.argv[1]) if len(sys.argv) > 1 else 8731
    HTTPServer(("127.0.0.1", port), Handler).serve_forever()
