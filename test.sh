#!/bin/bash
# Builds every project and runs every test: starts the stand-in IMAP server for the QUAVATRA tests,
# runs them under Mono and Xvfb, then stops the server.
cd "$(dirname "$0")"
dir=$(stubs/imap-server.sh) || exit 1
trap 'dovecot -c "$dir/dovecot.conf" stop' EXIT
MONO_IOMAP=all xvfb-run -a dotnet test All.slnx
