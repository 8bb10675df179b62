#!/usr/bin/env bash
# Builds MT2163 and its tests, starts a throwaway PostgreSQL cluster (as the postgres user, since
# initdb refuses root), loads src/schema.sql and runs the xunit tests under Mono and Xvfb.
set -eu
cd "$(dirname "$0")/.."
# One run at a time on a machine: the program reads its settings from the test host's folder.
exec 9>/tmp/mt2163-tests.lock
flock 9
PORT=${MT2163_PGPORT:-54329}
PGBIN=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
DATA=$(mktemp -d /tmp/mt2163-pg.XXXXXX)
chown postgres "$DATA"
as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }
as_pg "$PGBIN/initdb" -D "$DATA/db" -U postgres -A trust -E UTF8 --locale=C >/dev/null
as_pg "$PGBIN/pg_ctl" -D "$DATA/db" -o "-p $PORT -k $DATA -c listen_addresses=localhost" -l "$DATA/log" -w start >/dev/null
trap 'as_pg "$PGBIN/pg_ctl" -D "$DATA/db" -m immediate stop >/dev/null; rm -rf "$DATA"' EXIT
psql -q -h localhost -p "$PORT" -U postgres -c "CREATE ROLE mt2163 LOGIN PASSWORD 'mt2163'" -c "CREATE DATABASE mt2163 OWNER mt2163"
psql -q -v ON_ERROR_STOP=1 -h localhost -p "$PORT" -U mt2163 -d mt2163 -f src/schema.sql >/dev/null
# The printer stand-in for F6: a CUPS queue that writes to a file, made before the tests start
# since Mono reads the printer list once.
grep -q '^FileDevice Yes' /etc/cups/cups-files.conf || echo "FileDevice Yes" >> /etc/cups/cups-files.conf
lpstat -r | grep -q "is running" || cupsd
mkdir -p /tmp/mt2163-print && chmod 777 /tmp/mt2163-print
lpadmin -p MT2163PRN -E -v file:///tmp/mt2163-print/MT2163PRN.out -m drv:///sample.drv/generic.ppd 2>/dev/null
export MT2163_TEST_DB="Host=localhost;Port=$PORT;Database=mt2163;Username=mt2163;Password=mt2163"
export LANG=ja_JP.UTF-8 MONO_IOMAP=all DOTNET_CLI_UI_LANGUAGE=en
# fd 9 (the lock) is closed for the test processes, so a killed run frees the lock.
timeout -k 20 "${MT2163_TEST_TIMEOUT:-900}" xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test tests/MT2163.Tests "$@" 9>&-
