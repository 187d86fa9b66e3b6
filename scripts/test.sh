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
PORT=$PORT dotnet test tests/CronoWEB.Tests/CronoWEB.Tests.vbproj -nologo | tee .run/test.log
RC=${PIPESTATUS[0]}
sed -nE 's/.*Failed: +([0-9]+), Passed: +([0-9]+), Skipped: +([0-9]+).*/\2 passed, \1 failed, \3 skipped/p' .run/test.log | tail -1
kill $START; wait $START 2>/dev/null
exit $RC
