#!/bin/bash
# Installs, configures and starts the mail servers the program talks to, on this machine only:
# Postfix (SMTP on 127.0.0.1:25, AUTH LOGIN without TLS through Dovecot's SASL) and
# Dovecot (POP3 on 127.0.0.1:110), with the mailboxes alice@, bob@ and carol@ of example.test.
# Each mailbox's password is its name followed by "pw" (alice@example.test / alicepw).
set -e
export DEBIAN_FRONTEND=noninteractive
if ! command -v postfix >/dev/null || ! command -v dovecot >/dev/null || [ ! -e /usr/lib/dovecot/pop3 ] || [ ! -e /usr/lib/dovecot/lmtp ]; then
  echo "postfix postfix/main_mailer_type select No configuration" | debconf-set-selections
  apt-get install -y -q postfix dovecot-core dovecot-pop3d dovecot-lmtpd >/dev/null
fi
postfix stop >/dev/null 2>&1 || true
doveadm stop >/dev/null 2>&1 || pkill -x dovecot >/dev/null 2>&1 || true
getent group vmail >/dev/null || groupadd -r vmail
getent passwd vmail >/dev/null || useradd -r -g vmail -d /var/vmail -s /usr/sbin/nologin vmail
mkdir -p /var/vmail && chown vmail:vmail /var/vmail
[ "$1" = "--clean" ] && rm -rf /var/vmail/example.test

: > /etc/dovecot/users
: > /etc/postfix/vmailbox
for u in alice bob carol; do
  echo "$u@example.test:{PLAIN}${u}pw" >> /etc/dovecot/users
  echo "$u@example.test OK" >> /etc/postfix/vmailbox
done
chmod 640 /etc/dovecot/users && chown root:dovecot /etc/dovecot/users

cat > /etc/dovecot/dovecot.conf <<'CONF'
protocols = pop3 lmtp
listen = 127.0.0.1
ssl = no
disable_plaintext_auth = no
auth_mechanisms = plain login
mail_location = maildir:/var/vmail/%d/%n
pop3_uidl_format = %08Xu%08Xv
log_path = /var/log/dovecot.log
passdb {
  driver = passwd-file
  args = scheme=PLAIN username_format=%u /etc/dovecot/users
}
userdb {
  driver = static
  args = uid=vmail gid=vmail home=/var/vmail/%d/%n
}
service lmtp {
  unix_listener /var/spool/postfix/private/dovecot-lmtp {
    mode = 0600
    user = postfix
    group = postfix
  }
}
service auth {
  unix_listener /var/spool/postfix/private/auth {
    mode = 0660
    user = postfix
    group = postfix
  }
}
CONF

cat > /etc/postfix/main.cf <<'CONF'
compatibility_level = 3.6
myhostname = mail.example.test
mydestination = localhost
inet_interfaces = loopback-only
inet_protocols = ipv4
mynetworks = 127.0.0.0/8
virtual_mailbox_domains = example.test
virtual_mailbox_maps = texthash:/etc/postfix/vmailbox
virtual_transport = lmtp:unix:private/dovecot-lmtp
smtpd_sasl_auth_enable = yes
smtpd_sasl_type = dovecot
smtpd_sasl_path = private/auth
smtpd_tls_security_level = none
smtpd_relay_restrictions = permit_mynetworks, permit_sasl_authenticated, reject_unauth_destination
maillog_file = /var/log/postfix.log
alias_maps =
alias_database =
message_size_limit = 1000000
CONF
touch /etc/postfix/master.cf
postfix check
dovecot </dev/null >/dev/null 2>&1
postfix start </dev/null >/dev/null 2>&1
for i in $(seq 1 30); do
  (exec 3<>/dev/tcp/127.0.0.1/25) 2>/dev/null && (exec 3<>/dev/tcp/127.0.0.1/110) 2>/dev/null && exit 0
  sleep 1
done
echo "mail servers did not start" >&2
exit 1
