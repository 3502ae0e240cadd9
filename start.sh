#!/bin/sh
# Builds, prepares the database and serves the site until stopped; "./start.sh test" runs the tests against it instead.
set -e
cd "$(dirname "$0")"
dotnet build src/App.vbproj
P=:
pg_ctlcluster 15 main status >/dev/null || { pg_ctlcluster 15 main start; P="pg_ctlcluster 15 main stop"; }
q() { su postgres -c "psql -tAc \"$1\""; }
[ "$(q "select 1 from pg_roles where rolname='promocion'")" ] || q "create role promocion login password 'promocion'"
[ "$(q "select 1 from pg_database where datname='promocion'")" ] || q "create database promocion owner promocion"
export PGPASSWORD=promocion
sql() { psql -h 127.0.0.1 -U promocion -qf "$1"; }
sql src/promocion.sql
fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000 &
M=$!
trap 'kill $M; nginx -p "$PWD/" -c nginx.conf -s stop; $P' EXIT
trap exit INT TERM
nginx -p "$PWD/" -c nginx.conf
U=http://127.0.0.1:8080/Admin/promocion.aspx?tipo=Calendario
curl -sfo /dev/null --retry 60 --retry-delay 1 $U
echo $U
if [ "$1" = test ]; then sql tests/rows.sql; dotnet test tests; else wait; fi
