#!/bin/sh
# Stops what start.sh started, by the pid files it left under run/.
DIR=$(cd "$(dirname "$0")" && pwd)
RUN=${RUN:-$DIR/run}
for f in nginx/nginx.pid fcgi.pid sql.pid; do
    if [ -f "$RUN/$f" ]; then
        PID=$(cat "$RUN/$f")
        if kill "$PID" 2>/dev/null; then
            i=0
            while kill -0 "$PID" 2>/dev/null && [ $i -lt 50 ]; do i=$((i + 1)); sleep 0.2; done
            kill -9 "$PID" 2>/dev/null || true
        fi
        rm -f "$RUN/$f"
    fi
done
