#!/usr/bin/env bash
# Builds everything, starts the site on a fresh database (port BRIBENO_TEST_PORT, default 8090), runs the tests
# under Mono, and stops the site.
set -eo pipefail
cd "$(dirname "$0")/.."
export BRIBENO_SITE=$(mktemp -d) BRIBENO_PORT=${BRIBENO_TEST_PORT:-8090}
export BRIBENO_URL=http://127.0.0.1:$BRIBENO_PORT/
trap 'bash stubs/start.sh stop; rm -rf "$BRIBENO_SITE"' EXIT
bash stubs/start.sh
mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    BribeNoTests/bin/Debug/net48/BribeNoTests.dll -noshadow
