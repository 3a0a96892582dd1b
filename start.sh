#!/usr/bin/env bash
# Builds the page and serves it at http://127.0.0.1:$PORT/BulkWholeBloodBag.aspx (PORT defaults to
# 8080) through Mono's fastcgi server behind nginx, until stopped.
set -e
cd "$(dirname "$0")"
PORT=${PORT:-8080}
dotnet build src/App.vbproj -nologo -v q
[ -f src/App_Data/BloodBank.db ] || sqlite3 src/App_Data/BloodBank.db < src/App_Data/schema.sql
mkdir -p obj/site
rm -f obj/site/fastcgi.sock
sed "s/8080/$PORT/" stubs/nginx.conf > obj/site/nginx.conf
PATH="$PWD/stubs:$PATH" MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=unix:"$PWD/obj/site/fastcgi.sock" &
trap 'kill $!' EXIT
echo "http://127.0.0.1:$PORT/BulkWholeBloodBag.aspx"
nginx -p "$PWD" -c obj/site/nginx.conf
