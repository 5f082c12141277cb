#!/usr/bin/env bash
# Builds every project (stubs/ included) and runs the tests under Mono and Xvfb.
#   bash build.sh           build and test
#   bash build.sh --no-test build only
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
[ -f stubs/Makefile ] && make -s -C stubs
dotnet build All.sln -nologo -v q -clp:ErrorsOnly
[ "${1:-}" = "--no-test" ] && exit 0

runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
dlls=$(ls tests/*/bin/Debug/*.Tests.dll tests/*/bin/Debug/*.Tests.exe 2>/dev/null)
mkdir -p out
set +e
xvfb-run -a mono "$runner" $dlls -noshadow -parallel none -xml out/tests.xml
rc=$?
set -e
# The closing line: N passed, N failed.
python3 - <<'PY'
import xml.etree.ElementTree as ET
r = ET.parse('out/tests.xml').getroot()
p = sum(int(a.get('passed', 0)) for a in r.iter('assembly'))
f = sum(int(a.get('failed', 0)) + int(a.get('errors', 0)) for a in r.iter('assembly'))
print(f"{p} passed, {f} failed")
PY
exit $rc
