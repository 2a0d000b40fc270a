#!/usr/bin/env bash
# Starts FTPSiteManager2 as a user starts it, with what it needs here: the FTP server of
# scripts/ftp-server.sh on 127.0.0.1, the shell folder value the program reads from the registry
# (written into Mono's registry), then the program under Mono. Arguments go to the program.
set -e
cd "$(dirname "$0")/.."
exe=001_FTPSiteManager2/src/bin/Release/net48/FTPSiteManager2.exe
[ -f "$exe" ] || dotnet build 001_FTPSiteManager2/src -c Release -nologo -v q
scripts/ftp-server.sh & server=$!
trap 'kill $server' EXIT
# The all-users desktop is a folder of its own (as in the tests), not the user's desktop.
common="${TMPDIR:-/tmp}/fsm2-common-desktop"
mkdir -p "$HOME/Desktop" "$common"
csharp -e "Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@\"SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Explorer\\Shell Folders\").SetValue(\"Common Desktop\", \"$common\");"
MONO_IOMAP=all mono "$exe" "$@"
