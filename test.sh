#!/bin/bash
# Builds, serves a copy of the site with a fresh database on 127.0.0.1:$TEST_PORT (default 8090), runs the tests, stops the site.
cd "$(dirname "$0")"
dotnet build src/App.vbproj -nologo -v q || exit 1
export SITE=$(mktemp -d)/site PORT=${TEST_PORT:-8090}
cp -r src "$SITE" && rm -f "$SITE/App_Data/site.db"
./start.sh > "$SITE.log" 2>&1 &
for i in $(seq 60); do curl -sf -o /dev/null "http://127.0.0.1:$PORT/reportloading.aspx" && break; sleep 2; done
SITE_URL=http://127.0.0.1:$PORT SITE_DB=$SITE/App_Data/site.db dotnet test tests
status=$?
kill $!
wait
exit $status
