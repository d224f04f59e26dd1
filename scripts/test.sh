#!/bin/bash
# Builds and starts the site on a new test database, runs the tests through HTTP, and stops it.
top=$(cd "$(dirname "$0")/.." && pwd)
export DB=$top/run/test.db PORT=${PORT:-8080}
rm -f "$DB" "$DB-wal" "$DB-shm"
"$top/scripts/start.sh" || exit 1
SITE_URL=http://127.0.0.1:$PORT/Admin/ dotnet test "$top/tests" -nologo
status=$?
"$top/scripts/stop.sh"
exit $status
