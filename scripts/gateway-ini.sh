# Sourced by scripts/start-ibps.sh and scripts/start-updateversion.sh: writes DBConfig.ini,
# DBConfigGW.ini and Language.ini into $BIN (the gateway program's folder, which it reads them from,
# in the format of Common.CommonUsing) where they are missing, pointing at the database stand-in.
# Settings (environment): those of scripts/db.sh (CITAD_DB_PORT, CITAD_DB_NAME, CITAD_DB_GW_NAME,
# CITAD_DB_USER, CITAD_DB_PASSWORD).
ini() { # $1 file, $2 schema
  [ -f "$BIN/$1" ] || printf '[DATABASE]\nDBType=ORA\nServer=127.0.0.1\nDatabase=127.0.0.1:%s/%s\nUser=%s\nPassword=%s\n' \
    "${CITAD_DB_PORT:-3307}" "$2" "${CITAD_DB_USER:-citad}" "${CITAD_DB_PASSWORD:-citad}" > "$BIN/$1"
}
ini DBConfig.ini "${CITAD_DB_NAME:-CITAD}"
ini DBConfigGW.ini "${CITAD_DB_GW_NAME:-CITADGW}"
[ -f "$BIN/Language.ini" ] || printf '[LANGUAGE]\nLanguage=VN\nAutoType=00\nOrderType=00\n' > "$BIN/Language.ini"
