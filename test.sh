#!/usr/bin/env bash
# Builds and starts the site on a test port, loads the tests' own rows, runs the tests against it
# and stops the site; exits non-zero when a test fails.
set -e
cd "$(dirname "$0")"
export PORT=${TEST_PORT:-8090} BASE_URL=http://127.0.0.1:${TEST_PORT:-8090}/
mkdir -p .run
./start.sh > .run/test-site.log 2>&1 &
trap 'kill $! 2>/dev/null; wait' EXIT
for i in $(seq 120); do
    curl -sf -o /dev/null "${BASE_URL}stubs/Login.aspx" && break
    sleep 2
done
PGOPTIONS=--client-min-messages=warning PGPASSWORD=indent psql -q -h 127.0.0.1 -U indent -d indent -v ON_ERROR_STOP=1 -f tests/TestData.sql
dotnet test tests/Tests.vbproj -nologo
