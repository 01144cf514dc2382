# Stand-in for an SMTP relay that needs STARTTLS and a login (like SendGrid's, which LORVAVEX.EVRERA's
# CLS_Email.SendEmailBySendGrid uses with EnableSSL on): Debian's aiosmtpd with the MailFolder handler of
# mail_folder.py, offering STARTTLS with the given certificate and accepting AUTH PLAIN/LOGIN only for the given
# login and password (after STARTTLS); mail is taken only after that login.
# Usage: PYTHONPATH=stubs/MailServer /usr/bin/python3 -m mail_tls <host> <port> <cert.pem> <key.pem> <login> <password> <folder>
import asyncio
import ssl
import sys

from aiosmtpd.smtp import SMTP, AuthResult
from mail_folder import MailFolder


def main(host, port, cert, key, login, password, folder):
    context = ssl.create_default_context(ssl.Purpose.CLIENT_AUTH)
    context.load_cert_chain(cert, key)
    # Mono's TLS client offers only signature algorithms that OpenSSL 3 refuses at its default security level.
    context.set_ciphers("DEFAULT:@SECLEVEL=0")

    def authenticator(server, session, envelope, mechanism, auth_data):
        ok = auth_data.login.decode() == login and auth_data.password.decode() == password
        return AuthResult(success=ok)

    loop = asyncio.new_event_loop()
    server = loop.run_until_complete(loop.create_server(
        lambda: SMTP(MailFolder(folder), tls_context=context, require_starttls=True, auth_required=True, authenticator=authenticator),
        host, int(port)))
    print("listening", flush=True)
    loop.run_forever()


if __name__ == "__main__":
    main(*sys.argv[1:])
