#!/usr/bin/env python3
# Stand-in for the licence web services (MinetraLicencias, MinetraLicenseService, MinetraMxLicenseService)
# that LicenseCore's SOAP clients call. It ALWAYS REFUSES: every operation gets a well-formed SOAP 1.1
# answer that means no (no such licence or key, not valid, not registered, false, 0, empty lists, or a
# refusal text), or, for the two calls whose callers read no result (SaveSecurityInfo, RecoverSecurityCode),
# a SOAP fault. It keeps nothing, makes no key and accepts no licence.
# Usage: python3 license_server.py <port>     (listens on 127.0.0.1:<port>, any path)
import sys
from collections import defaultdict
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

SOAP = "http://schemas.xmlsoap.org/soap/envelope/"

# Operations whose result is a refusal text (the client reads "" as "valid"/"done").
TEXT = {
    "ProgramSerialKeyIsValidForRegister": "La clave {ProgramSerialKey} no es válida para registrar {ProgramCode}.",
    "RegisterProgramSerialKey": "La clave {ProgramSerialKey} no fue registrada: no existe para la licencia {License}.",
    "VerifyLicenseExpiration": "La licencia {SerialKey} no existe o no está vigente.",
    "SatelliteSerialIsValidForRegister": "La clave {SerialKey} no es válida para registrar {ProgramName}.",
}
FALSE = {"UpdateProjectVersion", "CanCreateNewProject", "DeleteProject", "UnregisterSatellite", "RegisterSatelliteSerialKey"}
FAULT = {"SaveSecurityInfo", "RecoverSecurityCode"}
ZERO = {"CreateProject", "GetDatabaseUse", "RegisterSatellite", "CreateTrainingProject", "ExistsRFC"}
EMPTY_LIST = {"GetProjects", "GetProjectSerialKey", "GetTrainingSatellites", "ListasRFC"}
# Any other operation (GetLicense, GetProgramSerialKey, GetProgramSerialKeyByPcMac, GetProject, ...)
# gets an empty <OpResponse/>, which the client reads as Nothing: no such record.


def escape(text):
    return text.replace("&", "&amp;").replace("<", "&lt;").replace(">", "&gt;")


def answer(op, args, path):
    if op == "HelloWorld":
        return escape("Servicio de licencias %s (stand-in: rechaza todo)" % path)
    if op in TEXT:
        return escape(TEXT[op].format_map(args))
    if op in FALSE:
        return "false"
    if op in ZERO:
        return "0"
    if op in EMPTY_LIST:
        return ""
    return None


class Handler(BaseHTTPRequestHandler):
    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length") or 0))
        request = ET.fromstring(body).find("{%s}Body" % SOAP)[0]
        ns, op = request.tag[1:].split("}")
        args = defaultdict(str)
        for child in request.iter():
            args.setdefault(child.tag.split("}")[-1], child.text or "")
        result = answer(op, args, self.path)
        inner = "" if result is None else "<%sResult>%s</%sResult>" % (op, result, op)
        body = ("<soap:Fault><faultcode>soap:Server</faultcode><faultstring>El servicio de licencias rechaza %s."
                "</faultstring></soap:Fault>" % op if op in FAULT else
                '<%sResponse xmlns="%s">%s</%sResponse>' % (op, ns, inner, op))
        data = ('<?xml version="1.0" encoding="utf-8"?><soap:Envelope xmlns:soap="%s"><soap:Body>%s</soap:Body>'
                '</soap:Envelope>' % (SOAP, body)).encode("utf-8")
        self.send_response(500 if op in FAULT else 200)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def log_message(self, fmt, *a):
        sys.stderr.write("license_server: %s\n" % (fmt % a))


if __name__ == "__main__":
    ThreadingHTTPServer(("127.0.0.1", int(sys.argv[1])), Handler).serve_forever()
