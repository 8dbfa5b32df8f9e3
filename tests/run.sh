#!/bin/bash
# Builds the solution and runs every test under Mono; ends with "N passed, N failed".
set -o pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build Suite.sln -nologo -v q -clp:ErrorsOnly || exit 1
rm -f out/test-results.xml
mono out/bin/xunit/xunit.console.exe out/bin/Suite.Tests.dll -noshadow -parallel none -xml out/test-results.xml "$@"
rc=$?
python3 - <<'PY'
import xml.etree.ElementTree as ET
try:
    r = ET.parse("out/test-results.xml").getroot()
    p = sum(int(a.get("passed", 0)) for a in r.iter("assembly"))
    f = sum(int(a.get("failed", 0)) + int(a.get("errors", 0) or 0) for a in r.iter("assembly"))
    s = sum(int(a.get("skipped", 0)) for a in r.iter("assembly"))
except Exception:
    p, f, s = 0, 1, 0
print(f"{p} passed, {f} failed, {s} skipped")
PY
exit $rc
