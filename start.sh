#!/usr/bin/env bash
# Builds and starts everything the site needs on this machine, all on 127.0.0.1:
# PostgreSQL (fresh database from db/), the SQL Server stand-in (stubs/SqlServerStandIn) on 1433,
# fastcgi-mono-server4 serving src/ behind nginx on http://127.0.0.1:8080/.
#   bash start.sh        start, print the URL and keep running (Ctrl+C stops it all)
#   bash start.sh test   start, run the tests in tests/, stop; exits with the tests' status
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
run=$root/.run
port=${FV_PORT:-8080}
pgport=5433
export FV_PG="Host=127.0.0.1;Port=$pgport;Username=postgres;Database=fuerzaventa"
as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }
export PATH=/usr/lib/postgresql/15/bin:$PATH

stop() {
  [ -f "$run/nginx.pid" ] && nginx -c "$run/nginx.conf" -s stop 2>/dev/null || true
  pkill -f "fastcgi-mono-server4.*$run" 2>/dev/null || true
  pkill -f "SqlServerStandIn.dll" 2>/dev/null || true
  [ -d "$run/pg" ] && as_pg pg_ctl -D "$run/pg" -m fast stop >/dev/null 2>&1 || true
}
wait_port() { for _ in $(seq 1 120); do (echo >"/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0; sleep 0.5; done; echo "port $1 never opened"; return 1; }

stop
grep -q "dbserver.example" /etc/hosts || echo "127.0.0.1 dbserver.example db.example" >> /etc/hosts

dotnet build "$root/src/appFuerzaVenta.vbproj" -nologo -v q
dotnet build "$root/stubs/SqlServerStandIn" -c Release -nologo -v q

rm -rf "$run" && mkdir -p "$run/pg" "$run/tmp" "$run/adjuntos/RegxPax"
[ "$(id -u)" = 0 ] && chown postgres "$run/pg"
as_pg initdb -D "$run/pg" -U postgres -A trust --encoding=UTF8 --locale=C.UTF-8 >/dev/null
as_pg pg_ctl -D "$run/pg" -l "$run/pg/log" -w -o "-p $pgport -k $run/pg -c listen_addresses=127.0.0.1 -c datestyle='ISO, DMY'" start >/dev/null
psql() { command psql -h 127.0.0.1 -p $pgport -U postgres -q -v ON_ERROR_STOP=1 "$@"; }
psql -c "create database fuerzaventa" postgres
for f in stubs/SqlServerStandIn/tsql.sql db/schema.sql db/data.sql; do psql -d fuerzaventa -f "$root/$f" >/dev/null; done

dotnet "$root/stubs/SqlServerStandIn/bin/Release/net10.0/SqlServerStandIn.dll" >"$run/standin.log" 2>&1 &
wait_port 1433

sed -e "s#@RUN@#$run#g" -e "s#@ROOT@#$root#g" -e "s#@PORT@#$port#g" "$root/stubs/nginx.conf" >"$run/nginx.conf"
(cd "$root/src" && PATH="$root/stubs:$PATH" MONO_IOMAP=all TMPDIR="$run/tmp" \
  fastcgi-mono-server4 /applications=/:"$root/src/" /socket=tcp:127.0.0.1:9000 /logfile="$run/fastcgi.log" >"$run/fastcgi.out" 2>&1) &
nginx -c "$run/nginx.conf"
wait_port 9000
curl -fs -m 300 -o /dev/null "http://127.0.0.1:$port/login.aspx" || { echo "the site did not answer"; stop; exit 1; }

if [ "${1:-}" = test ]; then
  set +e
  dotnet test "$root/tests" -nologo
  rc=$?
  stop
  exit $rc
fi
trap stop EXIT INT TERM
echo "Site: http://127.0.0.1:$port/login.aspx"
wait
