#!/usr/bin/env bash
# Starts Debian's dovecot (run as root) as a local POP3 server: plain POP3 on 127.0.0.1:1110 and
# POP3 over SSL on 127.0.0.1:995, user bitdelete, password secret (USER/PASS or APOP), mail in the
# Maildir under $POP3_DIR (default /tmp/bitdelete-pop3). The SSL certificate is a self-signed one
# for localhost, added to the system's trust so that Mono accepts it; its subject names the time
# it was made, so that Mono never takes an older one of an earlier start for it.
set -e
dir=${POP3_DIR:-/tmp/bitdelete-pop3}
here=$(cd "$(dirname "$0")" && pwd)
if [ -f "$dir/run/master.pid" ]; then kill "$(cat "$dir/run/master.pid")" 2>/dev/null || true; sleep 1; fi
rm -rf "$dir"
mkdir -p "$dir/Maildir/new" "$dir/Maildir/cur" "$dir/Maildir/tmp" "$dir/run"
openssl req -x509 -newkey rsa:2048 -nodes -days 365 -subj "/O=BitDelete4 POP3 test $(date +%s%N)/CN=localhost" \
  -addext subjectAltName=DNS:localhost -keyout "$dir/key.pem" -out "$dir/cert.pem" 2>/dev/null
cp "$dir/cert.pem" /usr/local/share/ca-certificates/bitdelete-pop3.crt
update-ca-certificates --fresh >/dev/null 2>&1
echo 'bitdelete:{PLAIN}secret' > "$dir/passwd"
sed "s|@DIR@|$dir|g" "$here/dovecot.conf" > "$dir/dovecot.conf"
chmod 755 "$dir"
chmod -R a+rwX "$dir/Maildir"
dovecot -c "$dir/dovecot.conf" </dev/null >/dev/null 2>&1
echo "POP3 server on 127.0.0.1:1110 and :995, Maildir $dir/Maildir"
