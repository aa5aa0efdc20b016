#!/usr/bin/env bash
# Starts WMobMagDOb5 as a user would, on the display given (DISPLAY): the central SQL Server
# stand-in with its try data on 127.0.0.1,PORT (WMOB_SQL_PORT, default 14330), a fresh local
# database from LokalnaBaza.sql with the try settings (stubs/eKonfig004.sql: no scanner, typed
# input; the label printer's port WMOB_LABEL_PORT, default COM1), the label layouts in /wIzves,
# Konfig.xml beside the exe naming that database, then the program under mono.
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
sed -e "s/PORT/$port/" -e "s|'COM1'|'${WMOB_LABEL_PORT:-COM1}'|" stubs/eKonfig004.sql | cat 004_WMobMagDOb5/src/LokalnaBaza.sql - | sqlite3 "$run/wMobMagDob.sdf"
echo "<Konfig><ImeBazaSpec>$run/wMobMagDob.sdf</ImeBazaSpec></Konfig>" > "$bin/Konfig.xml"
gcc -shared -fPIC -o "$run/ptymodem.so" stubs/PtyModem/ptymodem.c -ldl   # a pty as the label printer's port
LD_PRELOAD=$run/ptymodem.so MONO_IOMAP=all mono "$bin/WMobMagDOb5.exe"
