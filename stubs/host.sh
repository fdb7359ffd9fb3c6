#!/bin/bash
# Stand-in for the host application: it lays out the host's folder and starts the address import
# from a subfolder of it, as the host does, and no more.
# Usage, after "dotnet build src": stubs/host.sh HOSTFOLDER
set -e
stubs=$(cd "$(dirname "$0")" && pwd)
host=$(mkdir -p "$1" && cd "$1" && pwd)
mkdir -p "$host/DBmysql" "$host/tmp"
cp "$stubs"/../src/bin/Debug/net48/* "$host/DBmysql/"
touch "$host/planverw.mdb"
[ -f "$host/PlanVerw.ini" ] || cp "$stubs/PlanVerw.ini" "$host/"
printf '[Einstellungen]\r\nTmp=%s\r\nTmpDate=%s\r\n' "$host/tmp" "$(date +%Y%m%d)" > "$host/$(id -un).ini"
[ -f "$host/tmp/Adresse.mdb" ] || sqlite3 "$host/tmp/Adresse.mdb" < "$stubs/Adresse.sql"
cd "$host/DBmysql"
MONO_IOMAP=all exec mono syroraDBmysql.exe
