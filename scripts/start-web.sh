#!/usr/bin/env bash
# Starts the site: builds the web assemblies, starts the database stand-in (scripts/db.sh), copies
# the assemblies into the site root's bin/ (013_CITAD/src/Web/bin, not kept in git), then starts
# mono's FastCGI server on the site root and nginx in front of it, both on 127.0.0.1, and prints
# the address. Run again, it rebuilds, copies what changed (the site reloads it) and leaves running
# servers as they are. scripts/stop-web.sh stops them.
#   scripts/start-web.sh [--no-build]
# Settings (environment): CITAD_WEB_PORT (the site's port, default 8080), CITAD_WEB_FCGI_PORT
# (the FastCGI server's, default CITAD_WEB_PORT + 1); the database's as in scripts/db.sh.
# Another small site (scripts/start-debug.sh) reuses this script with CITAD_WEB_SITE (its root),
# CITAD_WEB_RUN (its run folder), CITAD_WEB_PROJECTS (what is built), CITAD_WEB_BINS (the build
# output folders copied into bin/) and CITAD_WEB_INDEX (its start page).
set -eu
cd "$(dirname "$0")/.."
ROOT=$(pwd)
PORT=${CITAD_WEB_PORT:-8080}
FCGI_PORT=${CITAD_WEB_FCGI_PORT:-$((PORT + 1))}
SITE=${CITAD_WEB_SITE:-$ROOT/013_CITAD/src/Web}
RUN=${CITAD_WEB_RUN:-$ROOT/.run/web}
INDEX=${CITAD_WEB_INDEX:-Default.aspx}
export MONO_IOMAP=all
# ASP.NET compiles the Visual Basic pages with vbnc, which Debian lacks: stubs/vbnc stands in.
export PATH="$ROOT/stubs/vbnc:$PATH"

mkdir -p "$RUN"
if [ "${1:-}" != --no-build ]; then
  # 014 builds 013 and all it references. The output goes to a file, so that no build server that
  # outlives the build holds the caller's output open.
  for proj in ${CITAD_WEB_PROJECTS:-014_CITAD/src/App.vbproj stubs/Oracle.DataAccess/Oracle.DataAccess.csproj}; do
    dotnet build "$proj" -nologo -v:q -clp:ErrorsOnly >"$RUN/build.log" 2>&1 || { cat "$RUN/build.log" >&2; exit 1; }
  done
fi

bash scripts/db.sh start >/dev/null

# The site's code (013 with all it references, 014) and the Oracle client stand-in, which NHibernate
# loads by name. A file is copied only when it differs, so an unchanged site is not reloaded.
mkdir -p "$SITE/bin"
for dir in ${CITAD_WEB_BINS:-013_CITAD/src/bin/Debug 014_CITAD/src/bin/Debug stubs/Oracle.DataAccess/bin/Debug}; do
  for f in "$dir"/*.dll "$dir"/*.pdb; do
    [ -f "$f" ] || continue
    cmp -s "$f" "$SITE/bin/$(basename "$f")" || cp "$f" "$SITE/bin/"
  done
done

up() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
alive() { [ -f "$1" ] && kill -0 "$(cat "$1")" 2>/dev/null; }

if ! alive "$RUN/fastcgi.pid"; then
  # setsid: the server outlives the caller's terminal and process group.
  setsid fastcgi-mono-server4 --applications=/:"$SITE" --socket=tcp:127.0.0.1:"$FCGI_PORT" \
    --logfile="$RUN/fastcgi.log" --loglevels=Standard </dev/null >"$RUN/fastcgi.out" 2>&1 &
  echo $! > "$RUN/fastcgi.pid"
fi

if ! alive "$RUN/nginx.pid"; then
  mkdir -p "$RUN/tmp"
  cat > "$RUN/nginx.conf" <<EOF
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 64; }
http {
  access_log $RUN/nginx-access.log;
  client_body_temp_path $RUN/tmp/body;
  fastcgi_temp_path $RUN/tmp/fastcgi;
  proxy_temp_path $RUN/tmp/proxy;
  uwsgi_temp_path $RUN/tmp/uwsgi;
  scgi_temp_path $RUN/tmp/scgi;
  client_max_body_size 50m;
  server {
    listen 127.0.0.1:$PORT;
    root $SITE;
    location / {
      index $INDEX;
      fastcgi_index $INDEX;
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_read_timeout 3600;
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
    }
  }
}
EOF
  nginx -e "$RUN/nginx-error.log" -p "$RUN" -c "$RUN/nginx.conf" </dev/null >/dev/null 2>>"$RUN/nginx-error.log"
fi

for _ in $(seq 1 60); do up "$PORT" && up "$FCGI_PORT" && break; sleep 0.5; done
up "$PORT" && up "$FCGI_PORT" || { tail -20 "$RUN/fastcgi.out" "$RUN/nginx-error.log" >&2; exit 1; }
# The site's first request starts the application (pages compiled, database opened): wait until
# it answers without a server error.
answers() (
  exec 3<>"/dev/tcp/127.0.0.1/$PORT" || return 1
  printf 'GET /%s HTTP/1.0\r\nHost: 127.0.0.1\r\n\r\n' "$INDEX" >&3
  head -1 <&3 | grep -qv ' 5[0-9][0-9] '
)
for _ in $(seq 1 120); do answers 2>/dev/null && break; sleep 1; done
echo "http://127.0.0.1:$PORT/"
