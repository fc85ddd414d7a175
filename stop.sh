#!/usr/bin/env bash
# Stops the site that start.sh started; "stop.sh site" leaves MariaDB running.
cd "$(dirname "$0")"
if [ -f .run/nginx.pid ]; then kill "$(cat .run/nginx.pid)" 2>/dev/null; rm -f .run/nginx.pid; fi
if [ -f .run/fastcgi.pid ]; then
    pid=$(cat .run/fastcgi.pid)
    kill "$pid" 2>/dev/null
    for _ in 1 2 3 4 5; do kill -0 "$pid" 2>/dev/null || break; sleep 1; done
    kill -9 "$pid" 2>/dev/null
    rm -f .run/fastcgi.pid
fi
if [ "${1:-}" != site ] && [ -f .run/mariadb-started ]; then
    service mariadb stop >/dev/null
    rm -f .run/mariadb-started
fi
true
