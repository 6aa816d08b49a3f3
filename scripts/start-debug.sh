#!/usr/bin/env bash
# Starts the debug page of 010 (CITAD.DEBUG, Check.aspx) on its own small site, root
# 010_CITADDEBUG/src (Check.aspx, web.config; bin/ receives the build output, not kept in git),
# through scripts/start-web.sh: builds 010, starts the database stand-in, nginx and mono's FastCGI
# server on 127.0.0.1, and prints the address. scripts/stop-debug.sh stops it.
#   scripts/start-debug.sh [--no-build]
# Settings (environment): CITAD_DEBUG_PORT (default 8090; its FastCGI server takes the next port).
set -eu
cd "$(dirname "$0")/.."
ROOT=$(pwd)
export CITAD_WEB_PORT=${CITAD_DEBUG_PORT:-8090}
unset CITAD_WEB_FCGI_PORT
export CITAD_WEB_SITE=$ROOT/010_CITADDEBUG/src CITAD_WEB_RUN=$ROOT/.run/debug CITAD_WEB_INDEX=Check.aspx
export CITAD_WEB_PROJECTS="010_CITADDEBUG/src/CITAD.DEBUG.csproj stubs/Oracle.DataAccess/Oracle.DataAccess.csproj"
export CITAD_WEB_BINS="010_CITADDEBUG/src/bin/Debug stubs/Oracle.DataAccess/bin/Debug"
exec bash scripts/start-web.sh "$@"
