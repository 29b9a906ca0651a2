#!/usr/bin/env bash
# Installs what BWDashboard needs, builds it, starts PostgreSQL and the SQL Server stand-in, then:
#   ./run.sh test    runs the tests on a fresh database
#   ./run.sh start   starts the program on the database bwmodel (schema loaded when it is created)
set -euo pipefail
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! ls /usr/lib/postgresql/*/bin/initdb >/dev/null 2>&1; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete xvfb xauth postgresql
fi
dotnet build BWDashboard.slnx -c Release -nologo -v q

PG=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)
DATA=/tmp/bwdashboard-pg
PGARGS="-h /tmp -p 5433 -U postgres"
if [ ! -f $DATA/PG_VERSION ]; then
    mkdir -p $DATA && chown postgres $DATA
    su postgres -c "$PG/initdb -D $DATA -A trust" >/dev/null
fi
su postgres -c "$PG/pg_ctl -D $DATA status" >/dev/null || su postgres -c "$PG/pg_ctl -D $DATA -o '-p 5433 -k /tmp -h \"\"' -l $DATA/log -w start" >/dev/null

SCHEMA=""
if [ "${1:-}" = test ]; then
    DB=bwtest PORT=14330
    $PG/dropdb $PGARGS --if-exists $DB
else
    DB=bwmodel PORT=${PORT:-1433}
fi
$PG/createdb $PGARGS $DB 2>/dev/null && SCHEMA="--schema src/Database/BWModel.sql"
LOG=/tmp/bwdashboard-sqlserver-$PORT.log
dotnet stubs/SqlServer/bin/Release/net10.0/SqlServer.dll --postgres "Host=/tmp;Port=5433;Username=postgres;Database=$DB" --port $PORT $SCHEMA >$LOG 2>&1 &
trap "kill $! 2>/dev/null" EXIT
until grep -q listening $LOG; do sleep 0.5; kill -0 $! || { cat $LOG; exit 1; }; done

CONN="Data Source=127.0.0.1,$PORT;Initial Catalog=BWModel;User ID=bw;Password=bw"
if [ "${1:-}" = test ]; then
    xvfb-run -a mono tests/bin/Release/net48/BWDashboard.Tests.exe "$CONN;Workstation ID=bw-test.pc"
elif [ -n "${DISPLAY:-}" ]; then
    mono src/bin/Release/net48/BWDashboard.exe "$CONN"
else
    xvfb-run -a mono src/bin/Release/net48/BWDashboard.exe "$CONN"
fi
