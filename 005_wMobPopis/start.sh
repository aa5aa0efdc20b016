#!/usr/bin/env bash
# Starts wMobPopis as a user would, on the display given (DISPLAY): the central SQL Server stand-in on
# 127.0.0.1,PORT (WMOB_SQL_PORT, default 14330) and the web service stand-in on WMOB_WEB_PORT (default
# PORT+1), both for sending counts and fetching items; the local database /wmob/wMobPopis.sdf, kept
# between starts and made from LokalnaBaza.sql with the try settings (stubs/eKonfig005.sql: unit 1, no
# scanner, typed input) only when it is not there, its server address set to the stand-in on each start;
# Konfig.xml naming that database and WebServiceUrl.ini naming the web stand-in beside the exe; then the
# program under mono.
set -euo pipefail
cd "$(dirname "$0")/.."
port=${WMOB_SQL_PORT:-14330}
export WMOB_WEB_PORT=${WMOB_WEB_PORT:-$((port + 1))}
dotnet build WMobSuite.slnx -nologo -v q -clp:ErrorsOnly
bin=$PWD/005_wMobPopis/src/bin/Debug/net48
run=$(mktemp -d)
bash stubs/start.sh "$port" "$run/stand-ins.pid" "$run/central.db"
trap 'kill $(cat "$run/stand-ins.pid") 2>/dev/null || true' EXIT
db=/wmob/wMobPopis.sdf
mkdir -p /wmob
[ -f "$db" ] || cat 005_wMobPopis/src/LokalnaBaza.sql stubs/eKonfig005.sql | sqlite3 "$db"
sqlite3 "$db" ".parameter set :ip \"127.0.0.1,$port\"" "UPDATE eKonfig SET IPAdr = :ip"
echo "<Konfig><ImeBazaSpec>$db</ImeBazaSpec></Konfig>" > "$bin/Konfig.xml"
echo "<Konfig><WebServiceUrl>http://127.0.0.1:$WMOB_WEB_PORT/wmobsrv/wMobService.asmx</WebServiceUrl></Konfig>" > "$bin/WebServiceUrl.ini"
MONO_IOMAP=all mono "$bin/wMobPopis.exe"
