#!/usr/bin/env python3
# Stand-in for the TellMe notification web service (SOAP 1.1, namespace http://tempuri.org/) whose
# ProcessNotificationByRequest ServerZeroCore's CLS_TellMe_BAL calls through LORVAVEX.EVRERA's CLS_WebService.SOAP.
# It needs the AuthSoapHd header (UserName, Password), reads the Request parameter (JSON of a ServerZero request
# whose Data is a DataSet XML with a Variables table), keeps each processed request as <dataFolder>/<n>.json
# and answers ProcessNotificationByRequestResult with OK and Description (OK false, with the reason, when the
# header or the variables are missing).
# Usage: python3 tellme_server.py <port> <dataFolder>     (listens on 127.0.0.1:<port>, any path)
import json
import os
import sys
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from xml.sax.saxutils import escape

SOAP = "http://schemas.xmlsoap.org/soap/envelope/"
NS = "http://tempuri.org/"


def process(envelope):
    header = envelope.find("{%s}Header/{%s}AuthSoapHd" % (SOAP, NS))
    if header is None or not header.findtext("{%s}UserName" % NS) or not header.findtext("{%s}Password" % NS):
        return False, "Credenciales no recibidas (AuthSoapHd).", None
    call = envelope.find("{%s}Body/{%s}ProcessNotificationByRequest" % (SOAP, NS))
    if call is None:
        return False, "Operación no reconocida.", None
    request = json.loads(call.findtext("{%s}Request" % NS) or "{}")
    variables = []
    if request.get("Data"):
        for row in ET.fromstring(request["Data"]).findall("Variables"):
            variables.append({child.tag: child.text or "" for child in row})
    if not variables:
        return False, "La solicitud %s no trae variables." % request.get("Id"), None
    kept = {"Id": request.get("Id"), "ResquestType": request.get("ResquestType"),
            "Description": request.get("Description"), "Variables": variables}
    return True, "Solicitud %s procesada: %d variable(s)." % (request.get("Id"), len(variables)), kept


class Handler(BaseHTTPRequestHandler):
    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length") or 0))
        ok, description, kept = process(ET.fromstring(body))
        if kept is not None:
            folder = sys.argv[2]
            os.makedirs(folder, exist_ok=True)
            number = len([x for x in os.listdir(folder) if x.endswith(".json")]) + 1
            with open(os.path.join(folder, "%d.json" % number), "w", encoding="utf-8") as f:
                json.dump(kept, f, ensure_ascii=False)
        data = ('<?xml version="1.0" encoding="utf-8"?><soap:Envelope xmlns:soap="%s"><soap:Body>'
                '<ProcessNotificationByRequestResponse xmlns="%s"><ProcessNotificationByRequestResult>'
                '<OK>%s</OK><Description>%s</Description></ProcessNotificationByRequestResult>'
                '</ProcessNotificationByRequestResponse></soap:Body></soap:Envelope>'
                % (SOAP, NS, "true" if ok else "false", escape(description))).encode("utf-8")
        self.send_response(200)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)


if __name__ == "__main__":
    server = ThreadingHTTPServer(("127.0.0.1", int(sys.argv[1])), Handler)
    print("TellMe stand-in listening on 127.0.0.1:%s" % sys.argv[1], flush=True)
    server.serve_forever()
