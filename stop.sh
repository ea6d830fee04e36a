#!/bin/bash
# Stops what start.sh started.
run=$(dirname "$0")/.run
[ -f "$run/nginx.pid" ] && nginx -c "$(realpath "$run")/nginx.conf" -s stop
for name in host db; do
    [ -f "$run/$name.pid" ] && kill "$(cat "$run/$name.pid")" 2> /dev/null && rm "$run/$name.pid"
done
exit 0
