#!/usr/bin/python3
# Small replacement for a mail server (SMTP with AUTH LOGIN/PLAIN, no TLS) on 127.0.0.1, for the
# e-mail settings' credential test and the program's outgoing mail. Accounts come from a file of
# "address:password" lines; every message it accepts is kept as a file in the mail folder.
#   smtp-server.py [port] [accounts-file] [mail-folder]
import sys, time, os
from aiosmtpd.controller import Controller
from aiosmtpd.smtp import SMTP, AuthResult, LoginPassword

port = int(sys.argv[1]) if len(sys.argv) > 1 else 2525
accounts_file = sys.argv[2] if len(sys.argv) > 2 else os.path.join(os.path.dirname(__file__), 'accounts')
mail_folder = sys.argv[3] if len(sys.argv) > 3 else '/tmp/telbebex-mail'

def accounts():
    with open(accounts_file) as f:
        return dict(line.rstrip('\n').split(':', 1) for line in f if ':' in line)

def authenticator(server, session, envelope, mechanism, auth_data):
    ok = isinstance(auth_data, LoginPassword) and \
        accounts().get(auth_data.login.decode()) == auth_data.password.decode()
    return AuthResult(success=ok, handled=False)

class Keep:
    async def handle_DATA(self, server, session, envelope):
        os.makedirs(mail_folder, exist_ok=True)
        with open(os.path.join(mail_folder, '%d.eml' % time.time_ns()), 'wb') as f:
            f.write(envelope.original_content)
        return '250 OK'

class OneWriteReplies(SMTP):
    # A reply of several lines goes out in one write, as most mail servers send it.
    async def push(self, status):
        if isinstance(status, bytes):
            status = status.decode()
        lines = getattr(self, '_lines', [])
        if status[3:4] == '-':
            self._lines = lines + [status]
            return
        self._lines = []
        await super().push('\r\n'.join(lines + [status]))

class OneWriteController(Controller):
    def factory(self):
        return OneWriteReplies(self.handler, **self.SMTP_kwargs)

controller = OneWriteController(Keep(), hostname='127.0.0.1', port=port, authenticator=authenticator,
                        auth_require_tls=False)
controller.start()
print('SMTP on 127.0.0.1:%d' % port, flush=True)
try:
    while True:
        time.sleep(3600)
finally:
    controller.stop()
