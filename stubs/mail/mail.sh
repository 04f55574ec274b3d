#!/usr/bin/env bash
# Starts or stops the stand-in mail servers on 127.0.0.1: aiosmtpd (SMTP, smtpd.py) storing into Maildirs and
# dovecot serving it over POP3 and POP3 over SSL (a certificate made at start).
#   mail.sh start|stop [folder]   (folder: default /tmp/melranix-mail; holds the Maildirs, config, logs, pids)
# Ports: SMTP_PORT (10025), POP3_PORT (11110), POP3S_PORT (995). Mailboxes (user = password): melranix, optout, bounce;
# mail to <user>@any.host lands in that mailbox, any other recipient's in melranix.
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
run="$(mkdir -p "${2:-/tmp/melranix-mail}" && cd "${2:-/tmp/melranix-mail}" && pwd)"
case "${1:-}" in
start)
  users="melranix optout bounce"
  for u in $users; do mkdir -p "$run/mail/$u/new" "$run/mail/$u/cur" "$run/mail/$u/tmp"; done
  [ -f "$run/pop3.crt" ] || openssl req -x509 -newkey rsa:2048 -nodes -days 365 -subj /CN=127.0.0.1 \
    -keyout "$run/pop3.key" -out "$run/pop3.crt" 2>/dev/null
  # the mailbox belongs to the caller; under root to the system user "mail" (dovecot refuses uid 0)
  user="$(id -un)"; owner="$user"; as=()
  [ "$user" = root ] && { user=dovecot; owner=mail; chown -R mail:mail "$run/mail"; as=(setpriv --reuid=mail --regid=mail --clear-groups); }
  for u in $users; do echo "$u:{PLAIN}$u:$(id -u $owner):$(id -g $owner)::$run::"; done > "$run/users"
  sed -e "s|@RUN@|$run|g" -e "s|@UID@|$(id -u $owner)|g" -e "s|@USER@|$user|g" \
      -e "s|@POP3@|${POP3_PORT:-11110}|g" -e "s|@POP3S@|${POP3S_PORT:-995}|g" "$here/dovecot.conf" > "$run/dovecot.conf"
  /usr/sbin/dovecot -c "$run/dovecot.conf"
  nohup "${as[@]}" /usr/bin/python3 "$here/smtpd.py" "$run/mail" "${SMTP_PORT:-10025}" > "$run/smtpd.log" 2>&1 &
  echo $! > "$run/smtpd.pid"
  for _ in $(seq 50); do
    (exec 3<>/dev/tcp/127.0.0.1/"${SMTP_PORT:-10025}") 2>/dev/null && exit 0
    sleep 0.1
  done
  echo "smtpd did not start: $(cat "$run/smtpd.log")" >&2; exit 1 ;;
stop)
  [ -f "$run/dovecot.conf" ] && /usr/sbin/dovecot -c "$run/dovecot.conf" stop 2>/dev/null || true
  [ -f "$run/smtpd.pid" ] && kill "$(cat "$run/smtpd.pid")" 2>/dev/null || true
  rm -f "$run/smtpd.pid" ;;
*) echo "usage: $0 start|stop [folder]" >&2; exit 2 ;;
esac
