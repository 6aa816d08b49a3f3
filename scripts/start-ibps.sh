#!/usr/bin/env bash
# Starts the gateway program (006 IBPSCommunication) under Mono and Xvfb:
#   builds it, the updater that it starts and the central-server stand-in, starts the database
#   stand-in (scripts/db.sh), makes the program's working folder .run/gateway with its DBConfig.ini,
#   DBConfigGW.ini, Language.ini and the folders that the seed names (scripts/gateway-ini.sh), starts the
#   central-server stand-in (stubs/CentralServer) on its folder and then the program in that
#   working folder. The stand-in server stops when the program ends.
# Settings (environment, defaults below): CITAD_CENTRAL_DIR (the central server's folder),
# CITAD_GATEWAY_RUN (the working folder), and those of scripts/db.sh: CITAD_DB_PORT, CITAD_DB_NAME,
# CITAD_DB_GW_NAME, CITAD_DB_USER, CITAD_DB_PASSWORD. The seeded user logs in as admin / citad123.
set -eu
cd "$(dirname "$0")/.."
ROOT=$(pwd)
export MONO_IOMAP=all
export CITAD_CENTRAL_DIR=${CITAD_CENTRAL_DIR:-$ROOT/.run/central}
BIN=$ROOT/006_IBPSCommunication/src/bin/Debug
SRV=$ROOT/stubs/CentralServer/bin/Debug/CentralServer.exe

for proj in 006_IBPSCommunication/src/IBPSCommunication.vbproj 005_UpdateVersion/src/UpdateVersion.vbproj stubs/CentralServer/CentralServer.vbproj; do
  dotnet build "$proj" -nologo -v:q -clp:ErrorsOnly
done
bash scripts/db.sh start

source scripts/gateway-ini.sh

mkdir -p "$ROOT/.run" "$CITAD_CENTRAL_DIR"
mono "$SRV" "$CITAD_CENTRAL_DIR" > "$ROOT/.run/central-server.log" 2>&1 &
SRV_PID=$!
trap 'kill $SRV_PID 2>/dev/null || true' EXIT

cd "$RUN"
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$BIN/IBPSCommunication.exe" "$@"
