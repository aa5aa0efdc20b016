#!/bin/bash
# Starts the central SQL Server stand-in (stubs/SqlServer) in the background on 127.0.0.1,PORT with a
# fresh SQLite database made from stubs/SqlServer/schema.sql and data.sql, waits until it is ready and
# writes its pid to PIDFILE. It builds nothing: build it first with
#   dotnet build stubs/SqlServer/SqlServer.csproj   (-> stubs/SqlServer/bin/Debug/net48/SqlServer.exe)
# Usage: stubs/start.sh PORT [PIDFILE] [DATABASE]
# Defaults: PIDFILE /tmp/sqlserver-PORT.pid, DATABASE /tmp/sqlserver-PORT.db; the log is DATABASE.log.
# With WMOB_WEB_PORT set it also starts 005's web service stand-in (stubs/wMobService, built the same way) on
# http://127.0.0.1:WMOB_WEB_PORT/ and adds its pid as a second line of PIDFILE; its log is DATABASE.web.log.
# Stop them with: kill $(cat PIDFILE)
set -e
port=${1:?usage: start.sh PORT [PIDFILE] [DATABASE]}
pidfile=${2:-/tmp/sqlserver-$port.pid}
database=${3:-/tmp/sqlserver-$port.db}
folder=$(cd "$(dirname "$0")/SqlServer" && pwd)
exe=$folder/bin/Debug/net48/SqlServer.exe
web=$(dirname "$folder")/wMobService/bin/Debug/net48/wMobService.exe
[ -f "$exe" ] || { echo "start.sh: $exe is not built" >&2; exit 1; }
[ -z "${WMOB_WEB_PORT:-}" ] || [ -f "$web" ] || { echo "start.sh: $web is not built" >&2; exit 1; }
rm -f "$database" "$database-wal" "$database-shm"
# Waits until the stand-in with pid $1 writes "ready" to its log $2 and shows the log; stops here when it doesn't.
ready() {
	for i in $(seq 100); do
		if grep -q "ready" "$2"; then
			cat "$2"
			return 0
		fi
		kill -0 "$1" 2> /dev/null || break
		sleep 0.1
	done
	echo "start.sh: the $3 stand-in did not start:" >&2
	cat "$2" >&2
	exit 1
}
nohup mono "$exe" "$port" "$database" "$folder" > "$database.log" 2>&1 &
echo $! > "$pidfile"
ready $! "$database.log" "SQL Server"
if [ -n "${WMOB_WEB_PORT:-}" ]; then
	nohup mono "$web" "$WMOB_WEB_PORT" > "$database.web.log" 2>&1 &
	echo $! >> "$pidfile"
	ready $! "$database.web.log" wMobService
fi
