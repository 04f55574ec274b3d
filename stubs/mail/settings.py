# Points the 'SMTP' row of mail_server_config_list at the stand-in mail servers (mail.sh: the SMTP server the main
# program sends through, the POP3 mailboxes) and turns the service's
# bounce and opt-out handling on: the settings that the program's mail server configuration otherwise holds.
#   settings.py [database]   (default out/PR-MMM.dbm; made from PR-MMM.sql beside it when missing)
# Add --ssl to read both mailboxes over POP3 with SSL (port 995).
import os, sqlite3, sys

args = [a for a in sys.argv[1:] if a != '--ssl']
db = args[0] if args else 'out/PR-MMM.dbm'
ssl = '1' if '--ssl' in sys.argv else '0'
new = not os.path.exists(db)
conn = sqlite3.connect(db)
if new:
    conn.executescript(open(os.path.splitext(db)[0] + '.sql').read())
    conn.execute('PRAGMA journal_mode=WAL')
port = os.environ.get('POP3_PORT', '11110')
conn.execute("UPDATE mail_server_config_list SET setting_4 = ?, setting_5 = ?, setting_6 = ?, setting_11 = ?,"
             " setting_7 = ?, setting_8 = ?, setting_9 = ?, setting_12 = ?, setting_18 = ?, setting_21 = ?,"
             " hardbouncessl = ?, oupoutssl = ?, setting_1 = ?, setting_10 = ? WHERE server_type = ?",
             ('127.0.0.1', 'bounce', 'bounce', port, '127.0.0.1', 'optout', 'optout', port, '1', '1', ssl, ssl,
              '127.0.0.1', os.environ.get('SMTP_PORT', '10025'), 'SMTP'))
conn.commit()
conn.close()
