#!/bin/bash
# Starts the site on a fresh database (scripts/start.sh), builds the tests and runs them with
# NUnit's console runner under Mono.
set -e
cd "$(dirname "$0")/.."
bash scripts/start.sh
dotnet build tests/Tests.vbproj -nologo -v q
SITE_URL=http://127.0.0.1:${PORT:-8080} mono "$HOME/.nuget/packages/nunit.consolerunner/3.16.3/tools/nunit3-console.exe" \
    tests/bin/Tests.dll --noresult --noheader
