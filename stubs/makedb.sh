#!/usr/bin/env bash
# Stand-in for the host: makes a fresh database for the host stand-in and the add-on.
# Usage: bash stubs/makedb.sh FILE
set -e
here=$(cd "$(dirname "$0")" && pwd)
rm -f "$1"
cat "$here/host.sql" "$here/../BribeNo.Repository/BribeNo.sql" "$here/hostpages.sql" | sqlite3 "$1" >/dev/null
