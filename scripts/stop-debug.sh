#!/usr/bin/env bash
# Stops the debug site that scripts/start-debug.sh started (through scripts/stop-web.sh).
set -eu
cd "$(dirname "$0")/.."
CITAD_WEB_RUN=$(pwd)/.run/debug exec bash scripts/stop-web.sh
