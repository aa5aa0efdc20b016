#!/usr/bin/env bash
# Starts WMobMagDOb5 as a user would, on the display given (DISPLAY): the central SQL Server
# stand-in with its try data on 127.0.0.1,PORT (WMOB_SQL_PORT, default 14330); the local database
# /wmob/wMobMagDob.sdf, kept between starts and made from LokalnaBaza.sql with the try settings
# (stubs/eKonfig004.sql: no scanner, typed input, label printer on COM1) only when it is not there,
# its server address set to the stand-in and, when WMOB_LABEL_PORT is given, the label printer's port
# set to it on each start; the label layouts in /wIzves, Konfig.xml beside the exe naming that
# database, then the program under mono.
set -euo pipefail
cd "$(dirname "$0")/.."
port=${WMOB_SQL_PORT:-14330}
dotnet build WMobSuite.slnx -nologo -v q -clp:ErrorsOnly
bin=$PWD/004_WMobMagDOb5/src/bin/Debug/net48
run=$(mktemp -d)
mkdir -p /wmob /wIzves   # the handheld's folders (\wmob\ autosave, \wIzves\ label layouts)
cp 004_WMobMagDOb5/src/wIzves/* /wIzves/
bash stubs/start.sh "$port" "$run/stand-ins.pid" "$run/central.db"
trap 'kill $(cat "$run/stand-ins.pid") 2>/dev/null || true' EXIT
db=/wmob/wMobMagDob.sdf
[ -f "$db" ] || cat 004_WMobMagDOb5/src/LokalnaBaza.sql stubs/eKonfig004.sql | sqlite3 "$db"
sqlite3 "$db" ".parameter set :ip \"127.0.0.1,$port\"" "UPDATE eKonfig SET IPAdr = :ip"
[ -z "${WMOB_LABEL_PORT:-}" ] || sqlite3 "$db" ".parameter set :com \"$WMOB_LABEL_PORT\"" "UPDATE eKonfig SET KojComPortPec = :com"
echo "<Konfig><ImeBazaSpec>$db</ImeBazaSpec></Konfig>" > "$bin/Konfig.xml"
gcc -shared -fPIC -o "$run/ptymodem.so" stubs/PtyModem/ptymodem.c -ldl   # a pty as the label printer's port
LD_PRELOAD=$run/ptymodem.so MONO_IOMAP=all mono "$bin/WMobMagDOb5.exe"
