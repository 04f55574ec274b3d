# Stands in for the SMTP server of the program's sending: Debian's python3-aiosmtpd on 127.0.0.1, storing
# every message it receives in the Maildir that dovecot serves over POP3 (mail.sh starts it).
import mailbox, sys, time
from aiosmtpd.controller import Controller
from aiosmtpd.smtp import AuthResult


class MaildirHandler:
    def __init__(self, path):
        self.box = mailbox.Maildir(path, create=True)

    async def handle_DATA(self, server, session, envelope):
        self.box.add(envelope.original_content)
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
