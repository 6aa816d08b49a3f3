#!/usr/bin/env bash
# Installs with apt-get what the build, the programs and the tests need; skips what is there.
set -e
pkgs="gcc libc6-dev procps mono-complete mono-fastcgi-server4 nginx-light xvfb xauth mariadb-server"
missing=""
for p in $pkgs; do
  dpkg-query -W -f='${Status}' "$p" 2>/dev/null | grep -q "install ok installed" || missing="$missing $p"
done
if [ -n "$missing" ]; then
  sudo=""; [ "$(id -u)" -eq 0 ] || sudo="sudo"
  $sudo apt-get update -qq
  DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y -qq $missing
fi
command -v dotnet >/dev/null || { echo "dotnet SDK missing" >&2; exit 1; }
