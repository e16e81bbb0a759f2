#!/bin/bash
# Stops the vsftpd started by start.sh (by its pid file only).
PIDFILE=/run/vsftpd-ci.pid
[ -f "$PIDFILE" ] && kill "$(cat "$PIDFILE")" 2>/dev/null; rm -f "$PIDFILE"; exit 0
