#!/usr/bin/env bash
# Pokreće stranicu na ispitnom portu, izvodi sve testove i zaustavlja stranicu.
set -e
cd "$(dirname "$0")/.."
PORT=${PORT:-8089}
export SITE_URL=http://127.0.0.1:$PORT/
dotnet build tests/Tests.vbproj -nologo -v q -clp:ErrorsOnly
mkdir -p host/run
bash host/start.sh "$PORT" > host/run/test-site.log 2>&1 &
SITE=$!
trap 'kill $SITE 2>/dev/null; wait $SITE 2>/dev/null || true' EXIT
for i in $(seq 60); do
  curl -s -o /dev/null "${SITE_URL}Login.aspx" && break
  kill -0 $SITE 2>/dev/null || { cat host/run/test-site.log; exit 1; }
  sleep 1
done
dotnet test tests/Tests.vbproj --no-build
