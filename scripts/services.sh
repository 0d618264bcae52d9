#!/usr/bin/env bash
# Starts or stops what the library needs at run time: a throwaway PostgreSQL on 127.0.0.1:54329
# holding the four databases made from db/, and the SOAP stand-ins of stubs/SoapHost on
# 127.0.0.1:8731. Usage: scripts/services.sh start|stop
set -euo pipefail
cd "$(dirname "$0")/.."
run=/tmp/renbevio
pgbin=/usr/lib/postgresql/15/bin
export MONO_IOMAP=all
as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

case "${1:-}" in
start)
    "$0" stop >/dev/null 2>&1 || true
    mkdir -p "$run" && find "$run" -mindepth 1 -delete && mkdir -p "$run/pg" "$run/sock" "$run/mail-tests" "$run/mail-example"
    touch "$run/pg.log"
    [ "$(id -u)" = 0 ] && chown postgres "$run/pg" "$run/sock" "$run/pg.log"
    as_pg "$pgbin/initdb" -A trust -U postgres -D "$run/pg" >"$run/initdb.log"
    as_pg "$pgbin/pg_ctl" -D "$run/pg" -l "$run/pg.log" -w \
        -o "-c listen_addresses=127.0.0.1 -p 54329 -c unix_socket_directories=$run/sock" start >/dev/null
    for db in accountdb daassistant daadmin dacompany; do
        psql -q -h 127.0.0.1 -p 54329 -U postgres -c "CREATE DATABASE $db" >/dev/null
        psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -p 54329 -U postgres -d $db -f db/$db.sql >/dev/null
    done
    dotnet build -nologo -v q stubs/SoapHost/SoapHost.vbproj -o "$run/soaphost" >"$run/soaphost-build.log"
    nohup mono "$run/soaphost/SoapHost.exe" >"$run/soaphost.log" 2>&1 &
    echo $! >"$run/soaphost.pid"
    for _ in $(seq 50); do
        curl -s -o /dev/null -X POST -d false http://127.0.0.1:8731/control/approve && break
        sleep 0.2
    done
    echo "PostgreSQL on 127.0.0.1:54329 and the stand-ins on 127.0.0.1:8731 are running."
    ;;
stop)
    [ -f "$run/soaphost.pid" ] && kill "$(cat "$run/soaphost.pid")" 2>/dev/null || true
    [ -f "$run/pg/PG_VERSION" ] && as_pg "$pgbin/pg_ctl" -D "$run/pg" -m fast stop >/dev/null 2>&1 || true
    rm -f "$run/soaphost.pid"
    ;;
*)
    echo "usage: $0 start|stop" >&2; exit 2 ;;
esac
