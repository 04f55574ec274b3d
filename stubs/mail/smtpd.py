# Stands in for the SMTP server of the program's sending: Debian's python3-aiosmtpd on 127.0.0.1, storing
# every message it receives in the Maildir of each recipient's mailbox (the local part: optout@..., bounce@...;
# any other goes to melranix), which dovecot serves over POP3 (mail.sh starts it).
import mailbox, os, sys, time
from aiosmtpd.controller import Controller
from aiosmtpd.smtp import AuthResult


class MaildirHandler:
    def __init__(self, path):
        self.path = path

    async def handle_DATA(self, server, session, envelope):
        for rcpt in envelope.rcpt_tos:
            user = rcpt.split('@')[0].lower()
            if not os.path.isdir(os.path.join(self.path, user)):
                user = 'melranix'
            mailbox.Maildir(os.path.join(self.path, user)).add(envelope.original_content)
        return '250 OK'


if __name__ == '__main__':
    controller = Controller(MaildirHandler(sys.argv[1]), hostname='127.0.0.1', port=int(sys.argv[2]),
                            auth_require_tls=False,
                            authenticator=lambda *args: AuthResult(success=True))
    controller.start()
    try:
        while True:
            time.sleep(3600)
    finally:
        controller.stop()
