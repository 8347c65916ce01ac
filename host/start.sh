#!/usr/bin/env bash
# Gradi i pokreće stranicu na http://127.0.0.1:PORT/ (PORT je prvi argument, inače 8080) do prekida.
set -e
cd "$(dirname "$0")/.."
PORT=${1:-8080}
FCGI_PORT=$((PORT + 1000))
dotnet build src/App.vbproj -nologo -v q -clp:ErrorsOnly
mkdir -p host/run
sed "s/FCGI_PORT/$FCGI_PORT/; s/PORT/$PORT/" host/nginx.conf > host/run/nginx.conf
trap 'kill $(jobs -p) 2>/dev/null' EXIT
trap 'exit' INT TERM
fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:$FCGI_PORT &
nginx -p "$PWD" -c host/run/nginx.conf &
echo "http://127.0.0.1:$PORT/"
wait -n
