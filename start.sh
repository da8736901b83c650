#!/usr/bin/env bash
# Builds the page and serves it at http://127.0.0.1:$PORT/admin/highavailability/default.aspx through
# fastcgi-mono-server4 behind nginx, until stopped. Settings: PORT (8080), FCGI_PORT (9000), SITE (src).
set -e
cd "$(dirname "$0")"
PORT=${PORT:-8080}
FCGI_PORT=${FCGI_PORT:-9000}
SITE=$(realpath "${SITE:-src}")
dotnet build src/App.vbproj
[ -f "$SITE/App_Data/app.db" ] || sqlite3 "$SITE/App_Data/app.db" < src/App_Data/schema.sql
RUN=$(mktemp -d)
chmod 755 "$RUN"
mkdir -m 777 "$RUN/tmp"
sed -e "s|@PORT@|$PORT|" -e "s|@FCGI_PORT@|$FCGI_PORT|" -e "s|@SITE@|$SITE|" nginx.conf > "$RUN/nginx.conf"
trap 'kill $(jobs -p) 2>/dev/null; rm -rf "$RUN"' EXIT
trap 'exit 0' INT TERM
MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$SITE"/ /socket=tcp:127.0.0.1:"$FCGI_PORT" &
nginx -p "$RUN" -c "$RUN/nginx.conf" &
wait
