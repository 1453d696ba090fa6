#!/usr/bin/env bash
# Installs the Debian packages it lacks, starts the database and the service, builds and runs the tests.
set -e
cd "$(dirname "$0")/.."
need=""
for p in mono-devel mono-fastcgi-server4 nginx mariadb-server curl; do dpkg -s $p >/dev/null 2>&1 || need="$need $p"; done
if [ -n "$need" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need
fi
bash scripts/start.sh
SERVICE_URL=http://127.0.0.1:${PORT:-8080}/Service.asmx dotnet test tests/Tests.vbproj
