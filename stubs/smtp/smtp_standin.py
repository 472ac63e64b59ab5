#!/usr/bin/python3
"""Stand-in mail server for WindowPonies' feedback form, over Debian's python3-aiosmtpd.

Listens on 127.0.0.1, port 25 unless --port says otherwise, offers STARTTLS with a certificate
made at start for --host (the host name the program's mailHost setting names) and made trusted
for Mono with `cert-sync --user`, accepts AUTH with any name and password, and writes each mail
it receives, whole, as a file NNNN.eml into --folder. Runs until it is stopped.

    /usr/bin/python3 stubs/smtp/smtp_standin.py --folder received --host localhost
"""
import argparse
import os
import ssl
import subprocess
import tempfile
import time

from aiosmtpd.controller import Controller
from aiosmtpd.smtp import AuthResult


class SaveToFolder:
    def __init__(self, folder):
        self.folder = folder
        self.count = 0

    async def handle_DATA(self, server, session, envelope):
        self.count += 1
        name = os.path.join(self.folder, "%04d.eml" % self.count)
        with open(name + ".part", "wb") as mail:
            mail.write(envelope.original_content)
        os.replace(name + ".part", name)
        return "250 OK"


def accept_any(server, session, envelope, mechanism, auth_data):
    return AuthResult(success=True)


def make_certificate(host):
    folder = tempfile.mkdtemp(prefix="smtp-standin-")
    cert, key = os.path.join(folder, "cert.pem"), os.path.join(folder, "key.pem")
    subprocess.run(["openssl", "req", "-x509", "-newkey", "rsa:2048", "-nodes", "-days", "2",
                    # A subject of its own, so Mono finds this start's certificate by its name.
                    "-subj", "/O=stand-in %s/CN=%s" % (os.path.basename(folder), host), "-addext", "subjectAltName=DNS:%s,IP:127.0.0.1" % host,
                    "-keyout", key, "-out", cert], check=True, capture_output=True)
    subprocess.run(["cert-sync", "--user", cert], check=True, capture_output=True)
    context = ssl.create_default_context(ssl.Purpose.CLIENT_AUTH)
    # Mono's SmtpClient asks for TLS 1.0 with SHA-1 signatures, which OpenSSL refuses by default.
    context.minimum_version = ssl.TLSVersion.TLSv1
    context.set_ciphers("DEFAULT:@SECLEVEL=0")
    context.load_cert_chain(cert, key)
    return context


def main():
    parser = argparse.ArgumentParser()
    parser.add_argument("--folder", required=True)
    parser.add_argument("--host", default="localhost")
    parser.add_argument("--port", type=int, default=25)
    args = parser.parse_args()
    os.makedirs(args.folder, exist_ok=True)
    controller = Controller(SaveToFolder(args.folder), hostname="127.0.0.1", port=args.port,
                            server_hostname=args.host, tls_context=make_certificate(args.host),
                            require_starttls=False, authenticator=accept_any,
                            auth_require_tls=True)
    controller.start()
    print("listening", flush=True)
    try:
        while True:
            time.sleep(3600)
    finally:
        controller.stop()


if __name__ == "__main__":
    main()
