#!/bin/bash
# Starts the site on a fresh database (scripts/start.sh), builds the tests and runs them with
# NUnit's console runner under Mono; the browser tests use Debian's chromium and chromedriver.
set -e
cd "$(dirname "$0")/.."
dpkg -s chromium chromium-driver >/dev/null 2>&1 ||
    { apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq chromium chromium-driver >/dev/null; }
bash scripts/start.sh
dotnet build tests/Tests.vbproj -nologo -v q
SITE_URL=http://127.0.0.1:${PORT:-8080} mono "$HOME/.nuget/packages/nunit.consolerunner/3.16.3/tools/nunit3-console.exe" \
    tests/bin/Tests.dll --noresult --noheader
