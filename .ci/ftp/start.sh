#!/bin/bash
# Starts vsftpd (Debian package "vsftpd") on 127.0.0.1:21 with the config next to this script.
# Usage: start.sh [user:password ...]   (default: x5ftp:x5ftp-Test1, the user the tests log in as)
# Each user becomes a local system user whose FTP root (home, chrooted) is /srv/ftp-ci/<user>,
# writable by FTP and holding users/<user> (the layout the vault servers use).
# Idempotent: existing users get their password reset; a running server is left running.
set -e
DIR="$(cd "$(dirname "$0")" && pwd)"
ROOT=/srv/ftp-ci
PIDFILE=/run/vsftpd-ci.pid
command -v vsftpd >/dev/null || [ -x /usr/sbin/vsftpd ] || { echo "vsftpd missing: apt-get install -y vsftpd" >&2; exit 1; }
[ $# -gt 0 ] || set -- "x5ftp:x5ftp-Test1"
mkdir -p "$ROOT" /var/run/vsftpd/empty
for pair in "$@"; do
  user="${pair%%:*}"; pw="${pair#*:}"
  id "$user" >/dev/null 2>&1 || useradd -d "$ROOT/$user" -s /bin/bash "$user"
  echo "$user:$pw" | chpasswd
  mkdir -p "$ROOT/$user/users/$user"
  chown -R "$user:" "$ROOT/$user"
done
if [ -f "$PIDFILE" ] && kill -0 "$(cat "$PIDFILE")" 2>/dev/null; then exit 0; fi
setsid /usr/sbin/vsftpd "$DIR/vsftpd.conf" </dev/null >/var/log/vsftpd-ci.out 2>&1 &
echo $! > "$PIDFILE"
for i in $(seq 1 50); do
  (exec 3<>/dev/tcp/127.0.0.1/21) 2>/dev/null && exit 0
  sleep 0.1
done
echo "vsftpd did not start, see /var/log/vsftpd-ci.out" >&2; exit 1
