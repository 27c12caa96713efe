#!/bin/bash
# Stand-in mail server: starts Debian's dovecot as an IMAP server on 127.0.0.1:${IMAP_PORT:-10143},
# with its own config, one user (tester, password secret) and maildir
# mail in a new temp folder, whose path it prints. Stop it with: dovecot -c <that folder>/dovecot.conf stop
set -e
dir=$(mktemp -d /tmp/imap-server.XXXXXX)
chmod 755 "$dir"
mkdir -p "$dir/mail"
chown dovecot:dovecot "$dir/mail"
echo "tester:{PLAIN}secret" > "$dir/passwd"
cat > "$dir/dovecot.conf" <<CONF
protocols = imap
listen = 127.0.0.1
base_dir = $dir/run
log_path = $dir/dovecot.log
ssl = no
disable_plaintext_auth = no
default_login_user = dovenull
default_internal_user = dovecot
first_valid_uid = 1
mail_location = maildir:$dir/mail/%u
service imap-login {
  inet_listener imap {
    port = ${IMAP_PORT:-10143}
  }
}
passdb {
  driver = passwd-file
  args = scheme=PLAIN $dir/passwd
}
userdb {
  driver = static
  args = uid=dovecot gid=dovecot home=$dir/mail/%u
}
CONF
dovecot -c "$dir/dovecot.conf"
for i in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/${IMAP_PORT:-10143}) 2>/dev/null && break; sleep 0.1; done
echo "$dir"
