#!/usr/bin/python3
"""Stand-in for the mail server the suite sends through (smtp.live.com, port 587, STARTTLS).

A real SMTP server: Debian's aiosmtpd, on 127.0.0.1:587. It offers STARTTLS with the certificate
and key given (tests/run makes a self-signed one for smtp.live.com and has Mono trust it), takes
any AUTH login once TLS is on, and keeps each message it receives as SPOOL/<n>.eml, its envelope
in X-Envelope-From / X-Envelope-To lines before the message as it came.
Usage: smtp_server.py SPOOL CERT KEY
"""
import os
import ssl
import sys
import threading
import uuid

from aiosmtpd.controller import Controller
from aiosmtpd.smtp import AuthResult


class Spool:
    def __init__(self, folder):
        self.folder = folder

    async def handle_DATA(self, server, session, envelope):
        name = os.path.join(self.folder, uuid.uuid4().hex)
        with open(name + ".tmp", "wb") as f:
            f.write(b"X-Envelope-From: %s\r\n" % envelope.mail_from.encode())
            f.write(b"X-Envelope-To: %s\r\n" % ", ".join(envelope.rcpt_tos).encode())
            f.write(envelope.original_content)
        os.replace(name + ".tmp", name + ".eml")
        return "250 Message accepted for delivery"


def any_login(server, session, envelope, mechanism, auth_data):
    return AuthResult(success=True)


def main():
    spool, cert, key = sys.argv[1:4]
    os.makedirs(spool, exist_ok=True)
    tls = ssl.create_default_context(ssl.Purpose.CLIENT_AUTH)
    tls.load_cert_chain(cert, key)
    tls.set_ciphers("DEFAULT:@SECLEVEL=0")  # Mono's TLS client offers only signature algorithms below OpenSSL's default level
    controller = Controller(Spool(spool), hostname="127.0.0.1", port=587, server_hostname="smtp.live.com",
                            tls_context=tls, require_starttls=True, authenticator=any_login)
    controller.start()
    threading.Event().wait()


if __name__ == "__main__":
    main()
