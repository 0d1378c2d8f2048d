#!/bin/bash
# Starts the stand-in for the vendor's mail host: Exim (Debian package exim4-daemon-light) with
# exim4.conf beside this script, listening on 127.0.0.1:2587. Received mail lands in
# /var/lib/standin-mail/Maildir/new. Needs root. Mono's SmtpClient checks the server's
# certificate, so the self-signed certificate made here is added to Mono's trusted store of the
# calling user (cert-sync --user).
set -e
here=$(cd "$(dirname "$0")" && pwd)
run=/var/lib/standin-mail
command -v exim4 >/dev/null || DEBIAN_FRONTEND=noninteractive apt-get install -y exim4-daemon-light
# Exim makes the Maildir's folders only at its first delivery; readers expect them before.
mkdir -p "$run/spool" "$run/log" "$run/Maildir"/{new,cur,tmp}
chown -R Debian-exim:Debian-exim "$run"
if [ ! -f "$run/cert.pem" ]; then
  # Each certificate gets a subject of its own: cert-sync does not add a certificate whose subject
  # one already in the store has (a certificate made anew, as after removing $run, went untrusted).
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=ipsupport mail stand-in/serialNumber=$(date +%s)" \
    -addext "subjectAltName=IP:127.0.0.1,DNS:127.0.0.1,DNS:localhost" -keyout "$run/key.pem" -out "$run/cert.pem" 2>/dev/null
  chown Debian-exim "$run/key.pem" "$run/cert.pem"
fi
cert-sync --quiet --user "$run/cert.pem"
# With -C Exim drops root and runs as Debian-exim, which owns everything under $run.
(exec 3<>/dev/tcp/127.0.0.1/2587) 2>/dev/null || exim4 -C "$here/exim4.conf" -bd -q1m
for i in $(seq 1 20); do (exec 3<>/dev/tcp/127.0.0.1/2587) 2>/dev/null && exit 0; sleep 0.5; done
echo "mail stand-in did not start" >&2; exit 1
