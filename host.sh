#!/usr/bin/env bash
# Builds, hosts and tests the System Settings setup step under Mono.
#   bash host.sh install   the Debian packages that the build and the host need
#   bash host.sh test      builds, serves a copy of src/ with a fresh database, runs the tests
#   bash host.sh start     builds and serves src/ on http://127.0.0.1:8080/setup/systemsettings.aspx
# The host is nginx in front of fastcgi-mono-server4, with MariaDB and the directory stand-in.
set -euo pipefail
REPO=$(cd "$(dirname "$0")" && pwd)
RUN=/tmp/systemsettings-host
# Mono unloads the application the moment web.config changes, killing the request that wrote it;
# with the watcher off the request completes, and the server is restarted after it, as IIS recycles.
export MONO_MANAGED_WATCHER=disabled

install() {
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete mono-fastcgi-server4 nginx-light \
        mariadb-server binutils-mingw-w64-x86-64 >/dev/null
}

build() {
    if [ ! -f "$REPO/src/App_JScript/jquery-1.9.1.min.js" ]; then
        mkdir -p "$RUN/npm" && (cd "$RUN/npm" && npm pack -q jquery@1.9.1 >/dev/null && tar xzf jquery-1.9.1.tgz)
        cp "$RUN/npm/package/jquery.min.js" "$REPO/src/App_JScript/jquery-1.9.1.min.js"
    fi
    dotnet build "$REPO/src/App.vbproj" -nologo -v q
    dotnet build "$REPO/stubs/ActiveDirectory/ActiveDirectory.vbproj" -nologo -v q
}

# Starts MariaDB; with "fresh", or when the database is missing, loads the schema and its seed.
database() {
    mysqladmin ping >/dev/null 2>&1 || service mariadb start >/dev/null
    if [ "${1:-}" = fresh ] || ! mysql -e "USE passwordstate" 2>/dev/null; then
        mysql -e "DROP DATABASE IF EXISTS passwordstate; CREATE DATABASE passwordstate;
                  CREATE USER IF NOT EXISTS 'passwordstate'@'%' IDENTIFIED BY 'passwordstate';
                  GRANT ALL ON passwordstate.* TO 'passwordstate'@'%';"
        mysql passwordstate < "$REPO/src/App_Data/schema.sql"
    fi
}

wait_for_port() {
    for _ in $(seq 1 100); do
        (exec 3<>/dev/tcp/127.0.0.1/"$1") 2>/dev/null && return 0
        sleep 0.2
    done
    echo "nothing answers on port $1" >&2
    return 1
}

start_mono() {
    fastcgi-mono-server4 /applications=/:"$(cat "$RUN/site")" /socket=tcp:127.0.0.1:9000 >>"$RUN/mono.log" 2>&1 &
    echo $! >"$RUN/mono.pid"
    wait_for_port 9000
}

stop_pid() {
    [ -f "$RUN/$1.pid" ] || return 0
    local pid
    pid=$(cat "$RUN/$1.pid")
    kill "$pid" 2>/dev/null || true
    while kill -0 "$pid" 2>/dev/null; do sleep 0.1; done
    rm -f "$RUN/$1.pid"
}

# Restarts the application server, so that it reads web.config anew.
restart() {
    stop_pid mono
    start_mono
}

serve() {
    stop
    mkdir -p "$RUN"
    echo "$1" >"$RUN/site"
    mono "$REPO/stubs/ActiveDirectory/bin/Debug/net48/ActiveDirectory.exe" "$REPO/stubs/ActiveDirectory/accounts.txt" >"$RUN/ldap.log" 2>&1 &
    echo $! >"$RUN/ldap.pid"
    wait_for_port 389
    start_mono
    cat >"$RUN/nginx.conf" <<CONF
pid $RUN/nginx.pid;
error_log $RUN/nginx.log;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:8080;
        root $1;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param HTTP_HOST \$http_host; # with the port, as IIS gives it
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
CONF
    nginx -c "$RUN/nginx.conf"
    wait_for_port 8080
}

stop() {
    [ -f "$RUN/nginx.pid" ] && nginx -c "$RUN/nginx.conf" -s stop 2>/dev/null || true
    rm -f "$RUN/nginx.pid"
    stop_pid mono
    stop_pid ldap
}

# For the tests: the copy's web.config as committed, a fresh database and install log, a restart.
reset() {
    local site
    site=$(cat "$RUN/site")
    cp "$REPO/src/web.config" "$site/web.config"
    rm -f "$site/App_Data/InstallLog.txt"
    database fresh
    restart
}

case "${1:-}" in
    install) install ;;
    restart|reset|stop) "$1" ;;
    test)
        build
        database fresh
        rm -rf "$RUN/site-copy" && mkdir -p "$RUN" && cp -r "$REPO/src" "$RUN/site-copy"
        trap stop EXIT
        serve "$RUN/site-copy"
        SITE_DIR="$RUN/site-copy" HOST_SCRIPT="$REPO/host.sh" dotnet test "$REPO/tests/Tests.vbproj" -nologo
        ;;
    start)
        build
        database
        trap stop EXIT
        serve "$REPO/src"
        echo "Open http://127.0.0.1:8080/setup/systemsettings.aspx (Ctrl+C stops the host)"
        stamp=$(stat -c %Y "$REPO/src/web.config")
        while sleep 1; do
            if [ "$(stat -c %Y "$REPO/src/web.config")" != "$stamp" ]; then
                sleep 3 # the request that wrote web.config finishes first
                restart
                stamp=$(stat -c %Y "$REPO/src/web.config")
            fi
        done
        ;;
    *) sed -n 2,6p "$0"; exit 2 ;;
esac
