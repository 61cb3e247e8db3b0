#!/bin/sh
# Starts the SQL Server stand-in, the Mono FastCGI server and nginx on the loopback ports of
# settings.env (or of the file named by SETTINGS), then waits until the site answers.
# Builds nothing: run `dotnet build` for src/App.vbproj and stubs/SqlServerStandIn first.
set -e
DIR=$(cd "$(dirname "$0")" && pwd)
SETTINGS=${SETTINGS:-$DIR/settings.env}
. "$SETTINGS"
RUN=${RUN:-$DIR/run}
export MONO_IOMAP=all
# the web application connects to the stand-in on this port (see FnGetConnString)
export WELNONO_SQL="Data Source=127.0.0.1,$SQL_PORT;Initial Catalog=WELNONO;User ID=sa;Password=sa"

if [ ! -f "$DIR/src/bin/App.dll" ] || [ ! -f "$DIR/stubs/SqlServerStandIn/bin/SqlServerStandIn.dll" ]; then
    echo "build first: dotnet build src/App.vbproj; dotnet build stubs/SqlServerStandIn -o stubs/SqlServerStandIn/bin" >&2
    exit 1
fi
mkdir -p "$RUN/db" "$RUN/nginx"
for f in sql.pid fcgi.pid nginx/nginx.pid; do
    if [ -f "$RUN/$f" ] && kill -0 "$(cat "$RUN/$f")" 2>/dev/null; then
        echo "already running ($RUN/$f); run stop.sh first" >&2
        exit 1
    fi
done

# 1. SQL Server stand-in; it prints "READY <port>" once it listens.
: > "$RUN/sql.log"
dotnet "$DIR/stubs/SqlServerStandIn/bin/SqlServerStandIn.dll" --port "$SQL_PORT" --data "$RUN/db" \
    --schema "$DIR/src/Database" >> "$RUN/sql.log" 2>&1 &
echo $! > "$RUN/sql.pid"
i=0
until grep -q "^READY" "$RUN/sql.log"; do
    if ! kill -0 "$(cat "$RUN/sql.pid")" 2>/dev/null || [ $i -ge 120 ]; then
        echo "SQL Server stand-in did not start; see $RUN/sql.log" >&2
        cat "$RUN/sql.log" >&2
        "$DIR/stop.sh"
        exit 1
    fi
    i=$((i + 1)); sleep 0.5
done

# 2. Mono FastCGI server over src (the C# library writes its log files into the current folder).
cd "$RUN"
fastcgi-mono-server4 /applications=/:"$DIR/src" /socket=tcp:127.0.0.1:"$FCGI_PORT" > "$RUN/fastcgi.log" 2>&1 &
echo $! > "$RUN/fcgi.pid"

# 3. nginx with a configuration of its own under run/nginx.
USER_LINE=""
if [ "$(id -u)" = 0 ]; then USER_LINE="user root root;"; fi
sed -e "s|@RUN@|$RUN|g" -e "s|@ROOT@|$DIR/src|g" -e "s|@HTTP_PORT@|$HTTP_PORT|g" \
    -e "s|@FCGI_PORT@|$FCGI_PORT|g" -e "s|@USER_LINE@|$USER_LINE|g" \
    "$DIR/host/nginx.conf.in" > "$RUN/nginx/nginx.conf"
if ! nginx -p "$RUN/nginx" -c "$RUN/nginx/nginx.conf" -e "$RUN/nginx/error.log"; then
    "$DIR/stop.sh"
    exit 1
fi

# 4. Wait until the login page answers (the first request compiles the pages).
i=0
until [ "$(curl -s -o /dev/null -w '%{http_code}' "http://127.0.0.1:$HTTP_PORT/UI_login.aspx")" = 200 ]; do
    if ! kill -0 "$(cat "$RUN/fcgi.pid")" 2>/dev/null || [ $i -ge 300 ]; then
        echo "the site did not answer; see $RUN/fastcgi.log and $RUN/nginx/error.log" >&2
        tail -20 "$RUN/fastcgi.log" >&2
        "$DIR/stop.sh"
        exit 1
    fi
    i=$((i + 1)); sleep 1
done
echo "WELNONO is up: http://127.0.0.1:$HTTP_PORT/UI_login.aspx"
