#!/bin/bash
# Builds the screen and serves it on 127.0.0.1:$PORT (default 8080) with fastcgi-mono-server4 behind nginx; Ctrl-C stops both.
# SITE is the folder served (default src); its database App_Data/site.db is made from App_Data/schema.sql when missing.
set -e
cd "$(dirname "$0")"
PORT=${PORT:-8080}
SITE=${SITE:-$PWD/src}
RUN=$(mktemp -d)
dotnet build src/App.vbproj -nologo -v q
[ -f "$SITE/App_Data/site.db" ] || sqlite3 "$SITE/App_Data/site.db" < "$SITE/App_Data/schema.sql"
sed "s#@RUN@#$RUN#g; s#@SITE@#$SITE#; s#@PORT@#$PORT#; s#@FCGI@#$((PORT + 1))#" host/nginx.conf > "$RUN/nginx.conf"
trap 'kill $(jobs -p) 2>/dev/null' EXIT
trap exit INT TERM
PATH=$PWD/stubs:$PATH fastcgi-mono-server4 /applications=/:"$SITE" /socket=tcp:127.0.0.1:$((PORT + 1)) &
nginx -c "$RUN/nginx.conf" &
echo "Debug AD Sync Data: http://127.0.0.1:$PORT/admin/securitygroups/debugadsyncdata.aspx"
wait
