#!/bin/bash
# Runs a real FTP server (Debian's python3-pyftpdlib) on 127.0.0.1 for the tests and the README start.
# Usage: scripts/ftp-server.sh [port] [user] [password] [folder]
# Defaults come from FTP_PORT, FTP_USER, FTP_PASS, FTP_DIR, else 2121, test, test, /tmp/ftproot.
# Without a user (empty string) the server allows anonymous logins instead.
set -e
PORT="${1:-${FTP_PORT:-2121}}"
USER_NAME="${2-${FTP_USER-test}}"
PASSWORD="${3-${FTP_PASS-test}}"
DIR="${4:-${FTP_DIR:-/tmp/ftproot}}"
mkdir -p "$DIR"
ARGS=(-i 127.0.0.1 -p "$PORT" -d "$DIR" -w)
[ -n "$USER_NAME" ] && ARGS+=(-u "$USER_NAME" -P "$PASSWORD")
# Debian's interpreter, where python3-pyftpdlib is installed (another python3 may come first on PATH).
exec /usr/bin/python3 -m pyftpdlib "${ARGS[@]}"
