#!/usr/bin/env bash
# FREBill's two commands (run as root; the Debian packages named in README.md must be installed):
#   ./run.sh start   build, start PostgreSQL (loading stubs/oitshare.sql when the database is
#                    missing), and serve the site at http://localhost:8080/ until stopped
#   ./run.sh test    build, recreate the database, serve the site on port 8081 and run the tests
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD

build() {
    dotnet build src/FREBill.vbproj -nologo -v q -clp:ErrorsOnly
}

sql() {
    runuser -u postgres -- psql -v ON_ERROR_STOP=1 -qtA "$@"
}

database() {   # $1 = recreate: drop the database first
    service postgresql start >/dev/null
    until runuser -u postgres -- pg_isready -q; do sleep 1; done
    [ "$(sql -c "SELECT 1 FROM pg_roles WHERE rolname = 'frebill'")" = 1 ] ||
        sql -c "CREATE ROLE frebill LOGIN PASSWORD 'frebill'"
    if [ "${1:-}" = recreate ]; then sql -c "DROP DATABASE IF EXISTS oitshare"; fi
    if [ "$(sql -c "SELECT 1 FROM pg_database WHERE datname = 'oitshare'")" != 1 ]; then
        sql -c "CREATE DATABASE oitshare OWNER frebill"
        PGPASSWORD=frebill psql -h localhost -U frebill -d oitshare -v ON_ERROR_STOP=1 -q < stubs/oitshare.sql
    fi
}

# serve PORT FASTCGI_PORT DAEMON: fastcgi-mono-server4 runs src/, nginx passes every request to it.
serve() {
    RUN=$(mktemp -d /tmp/frebill-nginx.XXXXXX)
    cat > "$RUN/nginx.conf" <<CONF
daemon $3;
pid $RUN/nginx.pid;
error_log $RUN/error.log;
events {}
http {
    access_log off;
    client_body_temp_path $RUN;
    server {
        listen 127.0.0.1:$1;
        root $ROOT/src;
        index Default.aspx;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_index Default.aspx;
            fastcgi_pass 127.0.0.1:$2;
        }
    }
}
CONF
    (cd src && MONO_IOMAP=all exec fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:"$2" >"$RUN/fastcgi.log" 2>&1) &
    FASTCGI=$!
    trap 'kill $FASTCGI 2>/dev/null; [ -f "$RUN/nginx.pid" ] && kill $(cat "$RUN/nginx.pid") 2>/dev/null; true' EXIT
    nginx -p "$RUN" -c "$RUN/nginx.conf"
}

case "${1:-}" in
    start)
        build
        database
        echo "Serving http://localhost:8080/ (Ctrl-C stops it)"
        serve 8080 9000 off
        ;;
    test)
        build
        database recreate
        serve 8081 9001 on
        # The first request compiles the pages; wait for it.
        for _ in $(seq 120); do
            curl -sf -o /dev/null http://127.0.0.1:8081/ && break
            sleep 1
        done
        FREBILL_URL=http://127.0.0.1:8081/ dotnet test tests/FREBill.Tests.vbproj -nologo
        ;;
    *)
        echo "usage: $0 start | test" >&2
        exit 2
        ;;
esac
