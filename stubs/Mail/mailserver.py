#!/usr/bin/env python3
"""Mail server stand-in: an SMTP server with STARTTLS and AUTH (any user name and password) that
keeps each message it receives as <datadir>/mail<N>/message.eml, with each attachment saved beside
it under its file name. Built on Debian's python3-aiosmtpd.
Usage: mailserver.py DATADIR PORT CERT KEY"""
import os, ssl, sys, threading, time
from email import message_from_bytes, policy
from aiosmtpd.controller import Controller
from aiosmtpd.smtp import AuthResult

lock = threading.Lock()


class Keeper:
    async def handle_DATA(self, server, session, envelope):
        with lock:
            n = 1
            while os.path.exists(os.path.join(sys.argv[1], "mail%d" % n)):
                n += 1
            folder = os.path.join(sys.argv[1], "mail%d" % n)
            os.makedirs(folder)
        msg = message_from_bytes(envelope.original_content, policy=policy.default)
        for part in msg.iter_attachments():
            with open(os.path.join(folder, os.path.basename(part.get_filename() or "attachment")), "wb") as f:
                f.write(part.get_payload(decode=True))
        with open(os.path.join(folder, "message.eml"), "wb") as f:
            f.write(envelope.original_content)
        return "250 Message accepted for delivery"


def accept(server, session, envelope, mechanism, auth_data):
    return AuthResult(success=True)


os.makedirs(sys.argv[1], exist_ok=True)
ctx = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
ctx.load_cert_chain(sys.argv[3], sys.argv[4])
# Mono's TLS client offers SHA-1 signatures, which OpenSSL 3 refuses by default.
ctx.set_ciphers("DEFAULT:@SECLEVEL=0")
controller = Controller(Keeper(), hostname="127.0.0.1", port=int(sys.argv[2]), tls_context=ctx, require_starttls=True,
                        authenticator=accept, auth_require_tls=True, server_hostname="localhost")
controller.start()
while True:
    time.sleep(3600)
