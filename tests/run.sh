#!/usr/bin/env bash
# Builds the suite and runs every test project under mono, on an Xvfb display, against the
# central SQL Server stand-in (and the web service stand-in). Ends with "N passed, N failed".
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build WMobSuite.slnx -nologo -v q -clp:ErrorsOnly

export MONO_IOMAP=all
mkdir -p /wmob /wIzves /Temp /MobBck   # the handheld's folders, as the README's start makes them
cp 004_WMobMagDOb5/src/wIzves/* /wIzves/   # the label layouts, as 004's start puts them
out=$(mktemp -d)
pids=()
cleanup() { for p in "${pids[@]:-}"; do [ -n "$p" ] && kill "$p" 2>/dev/null || true; done; }
trap cleanup EXIT
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :97 -screen 0 1024x768x24 -nolisten tcp >/dev/null 2>&1 & pids+=($!)
  export DISPLAY=:97
  sleep 1
fi
export WMOB_SQL_PORT=${WMOB_SQL_PORT:-14330} WMOB_WEB_PORT=${WMOB_WEB_PORT:-14331}
bash stubs/start.sh "$WMOB_SQL_PORT" "$out/stand-ins.pid" "$out/central.db" >/dev/null
pids+=($(cat "$out/stand-ins.pid"))

# The label printer is a pseudo-terminal; Debian's Mono 6.8 needs stubs/PtyModem to open one as a serial port.
gcc -shared -fPIC -o "$out/ptymodem.so" stubs/PtyModem/ptymodem.c -ldl
runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
rc=0
for t in tests/*/bin/Debug/net48/*.Tests.dll; do
  LD_PRELOAD="$out/ptymodem.so" mono "$runner" "$t" -noappdomain -parallel none -nologo -xml "$out/$(basename "$t").xml" || rc=1
done
python3 - "$out" <<'PY'
import glob, sys, xml.etree.ElementTree as ET
p = f = 0
for x in glob.glob(sys.argv[1] + "/*.xml"):
    for a in ET.parse(x).getroot().iter("assembly"):
        p += int(a.get("passed", 0)); f += int(a.get("failed", 0)) + int(a.get("errors", 0))
print(f"{p} passed, {f} failed")
PY
exit $rc
