#!/usr/bin/env bash
# Builds every project (stubs/ included) and runs the tests under Mono and Xvfb.
#   bash build.sh           build and test
#   bash build.sh --no-test build only
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all LANG=C.UTF-8
[ -f stubs/Makefile ] && make -s -C stubs
dotnet build All.sln -nologo -v q -clp:ErrorsOnly
[ "${1:-}" = "--no-test" ] && exit 0

runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
rm -rf out/tests && mkdir -p out/tests
# One runner a test assembly, each writing its own results.
for dll in tests/*/bin/Debug/*.Tests.dll tests/*/bin/Debug/*.Tests.exe; do
  [ -f "$dll" ] || continue
  name=$(basename "${dll%.*}")
  timeout 1500 xvfb-run -a mono "$runner" "$dll" -noshadow -parallel none -xml "out/tests/$name.xml" || true
  # Mono can hang finalizing WinForms controls as the runner unloads the test domain, before the
  # results are written: run such an assembly once more.
  if [ ! -f "out/tests/$name.xml" ]; then
    echo "$name: the runner ended without results; running it again"
    timeout 1500 xvfb-run -a mono "$runner" "$dll" -noshadow -parallel none -xml "out/tests/$name.xml" || true
  fi
done
# The closing line: N passed, N failed (an assembly whose run wrote no results counts as one failure).
python3 - <<'PY'
import glob, os, xml.etree.ElementTree as ET
p = f = 0
for d in glob.glob('tests/*/bin/Debug/*.Tests.dll') + glob.glob('tests/*/bin/Debug/*.Tests.exe'):
    x = 'out/tests/' + os.path.splitext(os.path.basename(d))[0] + '.xml'
    if not os.path.exists(x):
        f += 1
        continue
    for a in ET.parse(x).getroot().iter('assembly'):
        p += int(a.get('passed', 0))
        f += int(a.get('failed', 0)) + int(a.get('errors', 0))
print(f"{p} passed, {f} failed")
exit(1 if f or not p else 0)
PY
