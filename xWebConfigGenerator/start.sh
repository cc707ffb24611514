#!/usr/bin/env bash
# Starts the page: fastcgi-mono-server4 on 127.0.0.1:9000 in the app root src/, nginx on 127.0.0.1:8080 in front.
set -e
cd "$(dirname "$0")"
export LD_LIBRARY_PATH="$PWD/src/bin${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
(cd src && exec fastcgi-mono-server4 /applications=/:"$PWD" /socket=tcp:127.0.0.1:9000 > ../fastcgi.log 2>&1 &)
for i in $(seq 60); do (exec 3<>/dev/tcp/127.0.0.1/9000) 2>/dev/null && break; sleep 1; done
nginx -p "$PWD/" -c nginx.conf
