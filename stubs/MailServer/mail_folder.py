# Handler for Debian's aiosmtpd (python3-aiosmtpd), standing in for the SMTP server that ServerZeroCore's
# Funciones.SendMail sends task e-mails to. It keeps each message received, decoded, in <folder>/<n>/:
# message.eml (as received), envelope.txt (MAIL FROM, then one RCPT TO a line), subject.txt, body.html
# (the HTML part) and each attachment under its own file name.
# Usage: PYTHONPATH=stubs/MailServer /usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:<port> -c mail_folder.MailFolder <folder>
import os
from email import message_from_bytes, policy


class MailFolder:
    def __init__(self, folder):
        self.folder = folder
        os.makedirs(folder, exist_ok=True)

    @classmethod
    def from_cli(cls, parser, *args):
        if len(args) != 1:
            parser.error("The folder where the messages go is required")
        return cls(args[0])

    async def handle_DATA(self, server, session, envelope):
        number = len(os.listdir(self.folder)) + 1
        target = os.path.join(self.folder, str(number))
        os.makedirs(target)
        message = message_from_bytes(envelope.content, policy=policy.default)
        with open(os.path.join(target, "message.eml"), "wb") as f:
            f.write(envelope.content)
        with open(os.path.join(target, "envelope.txt"), "w", encoding="utf-8") as f:
            f.write("\n".join([envelope.mail_from] + list(envelope.rcpt_tos)))
        with open(os.path.join(target, "subject.txt"), "w", encoding="utf-8") as f:
            f.write(message["Subject"] or "")
        body = message.get_body(preferencelist=("html",))
        if body is not None:
            with open(os.path.join(target, "body.html"), "w", encoding="utf-8") as f:
                f.write(body.get_content())
        for part in message.iter_attachments():
            with open(os.path.join(target, os.path.basename(part.get_filename())), "wb") as f:
                f.write(part.get_payload(decode=True))
        return "250 Message accepted for delivery"
