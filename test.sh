#!/usr/bin/env bash
# Builds the whole solution, then runs every test assembly under Mono with xunit's console runner
# and prints one line "N passed, N failed". Exits non-zero on a build error or a failed test.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build CSVToPCDConverter.sln -c Release -nologo -v:q -clp:ErrorsOnly || { echo "build failed"; exit 1; }
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe 2>/dev/null | head -1)
results=$(mktemp -d)
status=0
for dll in tests/*/bin/Release/net48/*.Tests.dll; do
  [ -e "$dll" ] || continue
  mono "$runner" "$dll" -noappdomain -nocolor -xml "$results/$(basename "$dll").xml" || status=1
done
python3 - "$results" <<'PY' || status=1
import glob, sys, xml.etree.ElementTree as ET
p = f = 0
for x in glob.glob(sys.argv[1] + '/*.xml'):
    for a in ET.parse(x).getroot().iter('assembly'):
        p += int(a.get('passed', 0)); f += int(a.get('failed', 0)) + int(a.get('errors', 0))
print('%d passed, %d failed' % (p, f))
sys.exit(1 if f else 0)
PY
exit $status
