#!/usr/bin/env python3
"""LeadsOnline ticket service stand-in: the SOAP endpoint ticketWS.asmx (SubmitTransaction) over HTTPS.
Each submitted ticket is kept as <datadir>/ticket<N>.xml (the <ticket> element as received, with the
<login> beside it), so a run can read what was reported.
Usage: ticketws.py DATADIR PORT CERT KEY   (garlerex setting LeadsOnlineAddress points at it)"""
import http.server, os, ssl, sys, threading
import xml.etree.ElementTree as ET

SOAP = "http://schemas.xmlsoap.org/soap/envelope/"
NS = "http://www.leadsonline.com/"
lock = threading.Lock()


def envelope(body):
    return ('<?xml version="1.0" encoding="utf-8"?><soap:Envelope xmlns:soap="%s"><soap:Body>%s'
            '</soap:Body></soap:Envelope>' % (SOAP, body)).encode()


class Handler(http.server.BaseHTTPRequestHandler):
    def do_POST(self):
        data = self.rfile.read(int(self.headers.get("Content-Length", 0)))
        action = self.headers.get("SOAPAction", "").strip('"')
        try:
            call = ET.fromstring(data).find("{%s}Body/{%s}SubmitTransaction" % (SOAP, NS))
            if action != NS + "SubmitTransaction" or call is None or call.find("{%s}ticket" % NS) is None:
                raise ValueError("Server did not recognize the value of HTTP Header SOAPAction: " + action)
            with lock:
                n = 1
                while os.path.exists(os.path.join(sys.argv[1], "ticket%d.xml" % n)):
                    n += 1
                ET.ElementTree(call).write(os.path.join(sys.argv[1], "ticket%d.xml" % n), encoding="utf-8")
            self.reply(200, envelope('<SubmitTransactionResponse xmlns="%s"/>' % NS))
        except Exception as e:
            self.reply(500, envelope('<soap:Fault><faultcode>soap:Client</faultcode><faultstring>%s</faultstring>'
                                     '</soap:Fault>' % str(e).replace("&", "&amp;").replace("<", "&lt;")))

    def reply(self, code, body):
        self.send_response(code)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)


os.makedirs(sys.argv[1], exist_ok=True)
server = http.server.ThreadingHTTPServer(("127.0.0.1", int(sys.argv[2])), Handler)
ctx = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
ctx.load_cert_chain(sys.argv[3], sys.argv[4])
# Mono's TLS client offers SHA-1 signatures, which OpenSSL 3 refuses by default.
ctx.set_ciphers("DEFAULT:@SECLEVEL=0")
server.socket = ctx.wrap_socket(server.socket, server_side=True)
server.serve_forever()
