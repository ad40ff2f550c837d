#!/usr/bin/env bash
# Builds the program, its stand-ins and the tests, then runs the tests under Xvfb with xunit's
# console runner; the last line reads "N passed, N failed". Exit code: the runner's.
set -u
cd "$(dirname "$0")/.."
export LANG=en_AU.UTF-8 MONO_IOMAP=all
for proj in tests/BrivoRixMYOBLiveInterface.Tests.vbproj stubs/SqlServer/SqlServer.vbproj stubs/ReckonHosted/ReckonHosted.vbproj; do
  dotnet build "$proj" -nologo -v q -clp:ErrorsOnly || exit 1
done
# The BrivoRix database stand-in the data-layer and service tests use (settings: 127.0.0.1,$BRIVORIX_SQL_PORT, sa/x).
dbdir=$(mktemp -d)
export BRIVORIX_SQL_PORT=${BRIVORIX_SQL_PORT:-14330}
mono stubs/SqlServer/bin/Debug/net48/SqlServerStandIn.exe $BRIVORIX_SQL_PORT "$dbdir/brivorix.db" db/BrivoRix.sql --user sa --password x < /dev/null > "$dbdir/sql.log" 2>&1 &
sqlpid=$!
trap 'kill -TERM $sqlpid 2>/dev/null; wait $sqlpid 2>/dev/null; rm -rf "$dbdir"' EXIT
for i in $(seq 1 100); do grep -q "^listening" "$dbdir/sql.log" && break; sleep 0.1; done
bin=tests/bin/Debug/net48
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
results="$PWD/tests/results.xml"
rm -f "$results"
xvfb-run -a -s "-screen 0 1024x768x24" mono "$runner" "$bin/BrivoRixMYOBLiveInterface.Tests.dll" -nologo -noshadow -parallel none -xml "$results"
rc=$?
python3 - "$results" <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    a = ET.parse(sys.argv[1]).getroot().findall("assembly")
except Exception:
    a = []
p = sum(int(x.get("passed", 0)) for x in a)
f = sum(int(x.get("failed", 0)) + int(x.get("errors", 0)) for x in a)
print(f"{p} passed, {f} failed")
PY
exit $rc
