#!/usr/bin/env bash
# Starts the updater (005 UpdateVersion) under Mono and Xvfb, as the gateway program (006) starts
# it, and waits for its run:
#   builds it and the gateway program, starts the database stand-in (scripts/db.sh), and runs it
#   in the gateway program's working folder .run/gateway, made as scripts/start-ibps.sh makes it
#   (scripts/gateway-ini.sh): the gateway's DBConfig.ini, DBConfigGW.ini and Language.ini, and the
#   folders that TBLENV_CONTROL names relative to it (as seeded): CITAD the site root, COMMUNICATION
#   the gateway program's folder, UPDATER the updater's, VERSION the release folder (empty at
#   first), beside the gateway's own folders (GTW/..., BACKUP).
# The updater applies what VERSION_UPDATE_INFO marks as pending from
# <VERSION_DIR>/CIVERS<NEW_VERSION's DESCRIPTION><NEW_VERSION> (CIWEB, COM, SCRIPT), writes the flags
# back, shows the result for 15 s and starts <COMMUNICATION_DIR>\IBPSCommunication.exe again; the
# virtual display stays up while that program runs. The exit code is the updater's.
#   scripts/start-updateversion.sh [--no-build]
# Settings (environment): CITAD_GATEWAY_RUN (the working folder), and those of scripts/db.sh
# (CITAD_DB_PORT, CITAD_DB_NAME, ...).
set -eu
cd "$(dirname "$0")/.."
ROOT=$(pwd)
export MONO_IOMAP=all
EXE=$ROOT/005_UpdateVersion/src/bin/Debug/UpdateVersion.exe

if [ "${1:-}" != --no-build ]; then
  for proj in 005_UpdateVersion/src/UpdateVersion.vbproj 006_IBPSCommunication/src/IBPSCommunication.vbproj; do
    dotnet build "$proj" -nologo -v:q -clp:ErrorsOnly
  done
fi
bash scripts/db.sh start

source scripts/gateway-ini.sh

cd "$RUN"
# A session of its own, so that the wait below sees only the gateway program this run started (the
# pattern is written so that it does not match this command itself).
setsid -w xvfb-run -a -s "-screen 0 1280x1024x24" bash -c '
  mono "$0"; rc=$?
  while pgrep -g 0 -f "[I]BPSCommunication[.]exe" >/dev/null; do sleep 2; done
  exit $rc' "$EXE" </dev/null
