#!/usr/bin/env bash
# Stops the servers scripts/start-web.sh started (nginx, then mono's FastCGI server), by the process
# IDs it wrote under .run/web (or CITAD_WEB_RUN). The database stand-in keeps running: scripts/db.sh stop stops it.
set -eu
cd "$(dirname "$0")/.."
RUN=${CITAD_WEB_RUN:-$(pwd)/.run/web}
for name in nginx fastcgi; do
  pid=$(cat "$RUN/$name.pid" 2>/dev/null || true)
  if [ -n "$pid" ] && kill -0 "$pid" 2>/dev/null; then
    kill "$pid"
    for _ in $(seq 1 20); do kill -0 "$pid" 2>/dev/null || break; sleep 0.25; done
  fi
  rm -f "$RUN/$name.pid"
done
