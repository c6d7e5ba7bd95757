#!/usr/bin/env bash
# Builds everything and runs the tests under Mono.
set -eo pipefail
cd "$(dirname "$0")/.."
dotnet build BribeNo.slnx -nologo -v q
mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    BribeNoTests/bin/Debug/net48/BribeNoTests.dll -noshadow
