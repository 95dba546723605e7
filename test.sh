#!/usr/bin/env bash
# Builds every part and runs all tests. Installs Mono and Xvfb where they are missing, starts an Xvfb
# display and a PostgreSQL server on localhost, and loads the payroll schema (db/payroll.sql) anew.
set -euo pipefail
cd "$(dirname "$0")"

if ! command -v mono >/dev/null || ! command -v Xvfb >/dev/null; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q mono-complete xvfb
fi

export DISPLAY="${DISPLAY:-:99}"
if ! pgrep -x Xvfb >/dev/null; then
  Xvfb "$DISPLAY" -screen 0 1024x768x24 -noreset >/dev/null 2>&1 &
  sleep 2
fi

PGDATA=/tmp/payroll-pg
if ! pg_isready -q -h localhost; then
  if [ ! -s "$PGDATA/PG_VERSION" ]; then
    mkdir -p "$PGDATA" && chown postgres "$PGDATA"
    runuser -u postgres -- initdb -D "$PGDATA" -U postgres -A trust >/dev/null
  fi
  runuser -u postgres -- pg_ctl -D "$PGDATA" -o "-c listen_addresses=localhost" -l "$PGDATA/log" -w start >/dev/null
fi
psql -h localhost -U postgres -q -c "DROP DATABASE IF EXISTS payroll" -c "CREATE DATABASE payroll"
psql -h localhost -U postgres -d payroll -q -v ON_ERROR_STOP=1 -f db/payroll.sql

dotnet test All.slnx -m:1
