#!/bin/bash
# Builds, starts the site with the tests' data, runs the tests and stops what it started.
cd "$(dirname "$0")"
./start.sh tests/TestData.sql || { ./stop.sh; exit 1; }
dotnet test tests 2>&1 | tee /tmp/actdatasearch/test.log
rc=${PIPESTATUS[0]}
./stop.sh
sed -nE 's/.*Failed: +([0-9]+), Passed: +([0-9]+).*/\2 passed, \1 failed/p' /tmp/actdatasearch/test.log
exit $rc
