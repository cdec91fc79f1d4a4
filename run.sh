#!/usr/bin/env bash
# Builds DORVADEX and runs it with the stand-ins of the servers it talks to (stubs/, README).
#   bash run.sh test           install what is missing, build, start the services, run the tests
#   bash run.sh start ARGS...  the same set-up, then the example with ARGS (config, vies, validate, ...)
# It stops what it started when it ends.
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD RUN=$PWD/.run
mkdir -p "$RUN"

need=()
command -v mono >/dev/null || need+=(mono-complete)
command -v xvfb-run >/dev/null || need+=(xvfb xauth)
command -v mariadb >/dev/null || need+=(mariadb-server)
command -v sqlite3 >/dev/null || need+=(sqlite3)
command -v openssl >/dev/null || need+=(openssl)
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null
fi

dotnet build DORVADEX.sln -nologo -v q -clp:ErrorsOnly >"$RUN/build.log" || { cat "$RUN/build.log"; exit 1; }

DB_STARTED= SERVICES_PID=
stop() {
  [ -z "$SERVICES_PID" ] || kill "$SERVICES_PID" 2>/dev/null || true
  [ -z "$DB_STARTED" ] || mariadb-admin shutdown 2>/dev/null || true
}
trap stop EXIT

wait_port() {
  for _ in $(seq 1 120); do (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0; sleep 0.5; done
  echo "port $1 did not open" >&2; return 1
}

if ! mariadb-admin ping >/dev/null 2>&1; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  mysqld_safe --user=mysql >"$RUN/mariadb.log" 2>&1 &
  DB_STARTED=1
  wait_port 3306
fi
# The tests start from the shipped data; the example keeps what a user put in.
if [ "${1:-}" = test ] || ! mariadb -e "use BpData" 2>/dev/null; then
  for f in db/[0-9]*.sql; do mariadb < "$f"; done
fi
rm -f "$RUN/BpSystem.vdb6" && sqlite3 "$RUN/BpSystem.vdb6" < db/system.sql

# A new subject each time, so that the trust store never holds two certificates under one name.
if [ ! -f "$RUN/localhost.pfx" ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/O=DORVADEX stand-in $(date +%s%N)/CN=localhost" -addext subjectAltName=DNS:localhost \
    -keyout "$RUN/localhost.key" -out "$RUN/localhost.pem" 2>/dev/null
  openssl pkcs12 -export -in "$RUN/localhost.pem" -inkey "$RUN/localhost.key" -out "$RUN/localhost.pfx" -passout pass:dorvadex
fi
cert-sync --user "$RUN/localhost.pem" >/dev/null

dotnet stubs/Services/bin/Debug/net10.0/Services.dll "$RUN" >"$RUN/services.log" 2>&1 &
SERVICES_PID=$!
wait_port 1433 && wait_port 8081 && wait_port 8443

export PATH="$ROOT/stubs:$PATH" XDG_OPEN_LOG="$RUN/xdg-open.log" MONO_IOMAP=all
case "${1:-}" in
  test)
    xvfb-run -a dotnet test tests/DORVADEX.Tests.vbproj --no-build ;;
  start)
    shift
    if [ -n "${DISPLAY:-}" ]; then mono example/bin/Debug/net48/Example.exe "$@"
    else xvfb-run -a mono example/bin/Debug/net48/Example.exe "$@"; fi ;;
  *)
    echo "usage: bash run.sh test | bash run.sh start ARGS..." >&2; exit 2 ;;
esac
