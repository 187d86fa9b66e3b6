#!/bin/bash
# Starts the site (scripts/start.sh) in the background, waits for it, runs the tests, stops it.
cd "$(dirname "$0")/.."
PORT="${PORT:-8080}"
mkdir -p .run
bash scripts/start.sh > .run/start-$PORT.log 2>&1 &
START=$!
for i in $(seq 600); do
  curl -s -o /dev/null "http://127.0.0.1:$PORT/Login.aspx" && break
  kill -0 $START 2>/dev/null || { cat .run/start-$PORT.log; exit 1; }
  sleep 1
done
PORT=$PORT dotnet test tests/CronoWEB.Tests/CronoWEB.Tests.vbproj -nologo
RC=$?
kill $START; wait $START 2>/dev/null
exit $RC
