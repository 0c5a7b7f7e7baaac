#!/usr/bin/env bash
# The test command: builds, copies the site with a fresh database to a temporary folder, starts it on
# free ports with start.sh, runs the tests against it and stops it.
set -eu
ROOT=$(cd "$(dirname "$0")" && pwd)
dotnet build "$ROOT/src/SchoolJw.vbproj" -nologo -v q
WORK=$(mktemp -d)
chmod 755 "$WORK"  # nginx workers (another user) keep large request bodies under it
mkdir "$WORK/site"
(cd "$ROOT/src" && tar cf - --exclude=./obj --exclude='./DataBase/*.db' --exclude='./lanvevan.*' --exclude=./DataBase.mdb --exclude=./SqlError.txt .) | tar xf - -C "$WORK/site"
free_port() {
    local p=$1
    while (echo > /dev/tcp/127.0.0.1/$p) 2>/dev/null; do p=$((p + 1)); done
    echo $p
}
PORT=$(free_port $((18000 + RANDOM % 4000 * 2)))
FCGI_PORT=$(free_port $((PORT + 1)))
SITE="$WORK/site" PORT=$PORT FCGI_PORT=$FCGI_PORT setsid "$ROOT/start.sh" > "$WORK/start.log" 2>&1 &
HOST=$!
trap 'kill -- -$HOST 2>/dev/null; wait $HOST || true; rm -rf "$WORK"' EXIT
for i in $(seq 60); do
    curl -s -o /dev/null "http://127.0.0.1:$PORT/admin/Default.aspx" && break
    sleep 1
done
SCHOOLJW_URL="http://127.0.0.1:$PORT" SCHOOLJW_DB="$WORK/site/DataBase/SchoolJw.db" SCHOOLJW_SITE="$WORK/site" \
    dotnet test "$ROOT/tests/SchoolJw.Tests.vbproj" -nologo --logger "trx;LogFileName=tests.trx" --results-directory "$WORK/results" "$@" && rc=0 || rc=$?
grep -o '<Counters [^>]*' "$WORK/results/tests.trx" | sed -E 's/.* passed="([0-9]+)" failed="([0-9]+)".*/\1 passed, \2 failed/'
exit $rc
