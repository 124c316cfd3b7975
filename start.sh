#!/usr/bin/env bash
# Starts OBVANIA: MariaDB first (db/mariadb.sh: creates and loads uts_DMS on first use), then the program.
set -euo pipefail
cd "$(dirname "$0")"
bash db/mariadb.sh
exe=001_OBVANIA/src/bin/Debug/net48/OBVANIA.exe
[ -f "$exe" ] || dotnet build 001_OBVANIA/src/OBVANIA.vbproj -nologo -v q
# The part-number import grid's export names d:\import.xls: under Mono that is d:/import.xls here.
mkdir -p d:
MONO_IOMAP=all exec mono "$exe"
