# Sourced by scripts/start-ibps.sh and scripts/start-updateversion.sh (or run on its own, once the
# database stand-in is up): makes the gateway program's working folder $RUN (CITAD_GATEWAY_RUN,
# default .run/gateway), which both scripts run their program in and the updater starts the gateway
# program again in. The program reads its settings files and resolves the folders of the seed
# relative to it, so the gateway's files stay out of the program's own folder, which a version run
# backs up. Where missing, it writes there DBConfig.ini, DBConfigGW.ini and Language.ini (in the
# format of Common.CommonUsing) pointing at the database stand-in, links CITAD (the site root),
# COMMUNICATION (the gateway program's folder) and UPDATER (the updater's) as TBLENV_CONTROL names
# them, and makes the other folders that the database names: VERSION_DIR and BACKUP_DIR of
# TBLENV_CONTROL, the gateway folders (PATH_...) of TBLCI_PARA_GTW.
# Settings (environment): CITAD_GATEWAY_RUN, and those of scripts/db.sh (CITAD_DB_PORT,
# CITAD_DB_NAME, CITAD_DB_GW_NAME, CITAD_DB_USER, CITAD_DB_PASSWORD).
ROOT=${ROOT:-$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)}
RUN=${CITAD_GATEWAY_RUN:-$ROOT/.run/gateway}
mkdir -p "$RUN"
ini() { # $1 file, $2 schema
  [ -f "$RUN/$1" ] || printf '[DATABASE]\nDBType=ORA\nServer=127.0.0.1\nDatabase=127.0.0.1:%s/%s\nUser=%s\nPassword=%s\n' \
    "${CITAD_DB_PORT:-3307}" "$2" "${CITAD_DB_USER:-citad}" "${CITAD_DB_PASSWORD:-citad}" > "$RUN/$1"
}
ini DBConfig.ini "${CITAD_DB_NAME:-CITAD}"
ini DBConfigGW.ini "${CITAD_DB_GW_NAME:-CITADGW}"
[ -f "$RUN/Language.ini" ] || printf '[LANGUAGE]\nLanguage=VN\nAutoType=00\nOrderType=00\n' > "$RUN/Language.ini"
link() { [ -e "$RUN/$2" ] || ln -sfn "$1" "$RUN/$2"; }
link "$ROOT/013_CITAD/src/Web" CITAD
link "$ROOT/006_IBPSCommunication/src/bin/Debug" COMMUNICATION
link "$ROOT/005_UpdateVersion/src/bin/Debug" UPDATER
mariadb --no-defaults -h 127.0.0.1 -P "${CITAD_DB_PORT:-3307}" -u "${CITAD_DB_USER:-citad}" -p"${CITAD_DB_PASSWORD:-citad}" -N -B -e \
  "SELECT VALUE FROM ${CITAD_DB_NAME:-CITAD}.TBLENV_CONTROL WHERE TYPE IN ('VERSION_DIR', 'BACKUP_DIR')
   UNION ALL SELECT PARA_VALUE FROM ${CITAD_DB_GW_NAME:-CITADGW}.TBLCI_PARA_GTW WHERE PARA_NAME LIKE 'PATH%'" |
  while IFS= read -r dir; do (cd "$RUN" && mkdir -p "${dir//\\//}"); done
