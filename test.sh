#!/usr/bin/env bash
# Builds every project of FTPSiteManager2.sln, then runs all test assemblies under Mono on an X
# display (Xvfb) and prints one closing line "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
dotnet build FTPSiteManager2.sln -c Release -nologo -v q || exit 1
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: *//')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
mapfile -t tests < <(ls */tests/bin/Release/net48/*.Tests.dll)
export MONO_IOMAP=all
rm -f TestResults.xml
# The tests keep their registry, documents and settings in a home of their own.
export HOME="$(mktemp -d)"
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "${tests[@]}" -parallel none -noshadow -xml TestResults.xml
status=$?
python3 - <<'PY' || status=1
import xml.etree.ElementTree as ET
r = ET.parse("TestResults.xml").getroot().findall("assembly")
passed = sum(int(a.get("passed")) for a in r)
failed = sum(int(a.get("failed")) + int(a.get("errors", 0)) for a in r)
print(f"{passed} passed, {failed} failed")
PY
exit $status
