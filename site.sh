#!/usr/bin/env bash
# Builds the page, makes its database if it is missing, installs jQuery and serves the site on
# http://127.0.0.1:8080/IPBillingSearch.aspx until stopped. "./site.sh test" starts it, runs the
# tests against it and stops it.
set -e
cd "$(dirname "$0")"
dotnet build src/App.vbproj -nologo -v q
[ -f src/App_Data/CAS.db ] || sqlite3 src/App_Data/CAS.db < src/App_Data/CAS.sql
npm ci --prefix src --no-audit --no-fund
trap 'kill $(jobs -p) 2>/dev/null' EXIT
fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000 &
nginx -p "$PWD/" -c nginx.conf &
if [ "$1" != test ]; then wait; exit; fi
dotnet build tests/Tests.vbproj -nologo -v q
for i in $(seq 60); do curl -sf -o /dev/null http://127.0.0.1:8080/Login.aspx && break; sleep 1; done
mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe tests/bin/Tests.dll
