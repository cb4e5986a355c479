#!/usr/bin/env bash
# The database side: a private PostgreSQL 15 cluster with the purchasing database, and the SQL Server stand-in
# (stubs/SqlServer) in front of it. Usage: bash db/dbside.sh start|stop|reset
# Ports: PostgreSQL 127.0.0.1:${PGPORT_STANDIN:-55432}, SQL Server stand-in 127.0.0.1:${TDSPORT:-51433}.
set -euo pipefail
ROOT=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
RUN=$ROOT/run
PGBIN=/usr/lib/postgresql/15/bin
PGPORT=${PGPORT_STANDIN:-55432}
TDSPORT=${TDSPORT:-51433}
PROJ=$ROOT/stubs/SqlServer
DLL=$PROJ/bin/Debug/net10.0/SqlServer.dll
mkdir -p "$RUN"
PGDATA=$RUN/pg

# PostgreSQL refuses root: as root run it as the postgres user (cluster under /tmp if it cannot reach run/).
if [ "$(id -u)" = 0 ]; then
  AS_PG=(runuser -u postgres -- env -C /)
  if ! runuser -u postgres -- test -x "$RUN"; then PGDATA=/tmp/fenbenix-pg-$PGPORT; fi
else
  AS_PG=()
fi
psql_as() { local user=$1 db=$2; shift 2; "$PGBIN/psql" -X -q -v ON_ERROR_STOP=1 -h "$PGDATA" -p "$PGPORT" -U "$user" -d "$db" "$@"; }

pg_running() { [ -f "$PGDATA/postmaster.pid" ] && "${AS_PG[@]}" "$PGBIN/pg_ctl" -D "$PGDATA" status >/dev/null 2>&1; }

load_db() {
  psql_as postgres postgres -c "CREATE DATABASE purchasing OWNER fenbenix"
  psql_as fenbenix purchasing -f "$PROJ/compat.sql" -f "$ROOT/db/schema.sql"
  psql_as fenbenix purchasing <<'SQL'
GRANT USAGE ON SCHEMA dsdba, sqsdba, dbo TO purchasing_users;
GRANT ALL ON ALL TABLES IN SCHEMA dsdba, sqsdba, dbo TO purchasing_users;
GRANT ALL ON ALL SEQUENCES IN SCHEMA dsdba, sqsdba, dbo TO purchasing_users;
ALTER DEFAULT PRIVILEGES IN SCHEMA dsdba, sqsdba, dbo GRANT ALL ON TABLES TO purchasing_users;
ALTER DEFAULT PRIVILEGES IN SCHEMA dsdba, sqsdba, dbo GRANT ALL ON SEQUENCES TO purchasing_users;
SQL
}

start_pg() {
  if [ ! -f "$PGDATA/PG_VERSION" ]; then
    mkdir -p "$PGDATA"
    [ "$(id -u)" = 0 ] && chown postgres "$PGDATA"
    chmod 700 "$PGDATA"
    "${AS_PG[@]}" "$PGBIN/initdb" -D "$PGDATA" -U postgres -E UTF8 --locale=C.UTF-8 --locale-provider=icu --icu-locale=und \
      --auth-local=trust --auth-host=scram-sha-256 >"$RUN/initdb.log"
  fi
  if ! pg_running; then
    "${AS_PG[@]}" "$PGBIN/pg_ctl" -D "$PGDATA" -l "$PGDATA/server.log" -w -o "-p $PGPORT -k $PGDATA -c listen_addresses=127.0.0.1" start >/dev/null
  fi
  head -1 "$PGDATA/postmaster.pid" >"$RUN/postgres.pid"
  if [ -z "$(psql_as postgres postgres -tAc "SELECT 1 FROM pg_roles WHERE rolname='fenbenix'")" ]; then
    psql_as postgres postgres <<'SQL'
CREATE ROLE fenbenix LOGIN PASSWORD 'fenbenix' CREATEROLE CREATEDB;
CREATE ROLE purchasing_users NOLOGIN;
GRANT purchasing_users TO fenbenix WITH ADMIN OPTION;
SQL
  fi
  if [ -z "$(psql_as postgres postgres -tAc "SELECT 1 FROM pg_database WHERE datname='purchasing'")" ]; then load_db; fi
}

start_tds() {
  if [ ! -f "$DLL" ] || [ -n "$(find "$PROJ" -maxdepth 1 \( -name '*.vb' -o -name '*.vbproj' \) -newer "$DLL")" ]; then
    dotnet build "$PROJ/SqlServer.vbproj" -nologo -v q >"$RUN/sqlserver-build.log" || { cat "$RUN/sqlserver-build.log"; exit 1; }
  fi
  nohup dotnet "$DLL" "$TDSPORT" 127.0.0.1 "$PGPORT" >"$RUN/sqlserver.log" 2>&1 &
  echo $! >"$RUN/sqlserver.pid"
  for _ in $(seq 100); do
    if (exec 3<>"/dev/tcp/127.0.0.1/$TDSPORT") 2>/dev/null; then echo "127.0.0.1,$TDSPORT"; return 0; fi
    kill -0 "$(cat "$RUN/sqlserver.pid")" 2>/dev/null || break
    sleep 0.2
  done
  echo "SQL Server stand-in did not start:" >&2; cat "$RUN/sqlserver.log" >&2; exit 1
}

stop_tds() {
  if [ -f "$RUN/sqlserver.pid" ]; then
    local pid; pid=$(cat "$RUN/sqlserver.pid")
    if kill "$pid" 2>/dev/null; then while kill -0 "$pid" 2>/dev/null; do sleep 0.1; done; fi
    rm -f "$RUN/sqlserver.pid"
  fi
}

stop_pg() {
  if pg_running; then "${AS_PG[@]}" "$PGBIN/pg_ctl" -D "$PGDATA" -m fast -w stop >/dev/null; fi
  rm -f "$RUN/postgres.pid"
}

case "${1:-}" in
  start) stop_tds; start_pg; start_tds ;;
  stop) stop_tds; stop_pg ;;
  reset) stop_tds; start_pg; psql_as postgres postgres -c "DROP DATABASE purchasing WITH (FORCE)"; load_db; start_tds ;;
  *) echo "usage: bash db/dbside.sh start|stop|reset" >&2; exit 2 ;;
esac
