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
# Debian's interpreter, where python3-pyftpdlib is installed (another python3 may come first on PATH).
# Its threaded server, one thread a session: the single-loop one (python3 -m pyftpdlib) stops
# reading a session after another session's active-mode transfer. It logs to stderr.
exec /usr/bin/python3 -c '
import sys
from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import ThreadedFTPServer
port, user, password, folder = sys.argv[1:]
FTPHandler.authorizer = DummyAuthorizer()
if user:
    FTPHandler.authorizer.add_user(user, password, folder, perm="elradfmwMT")
else:
    FTPHandler.authorizer.add_anonymous(folder, perm="elradfmwMT")
ThreadedFTPServer(("127.0.0.1", int(port)), FTPHandler).serve_forever()
' "$PORT" "$USER_NAME" "$PASSWORD" "$DIR"
