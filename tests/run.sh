#!/usr/bin/env bash
# Builds the program, its stand-ins and the tests, runs the tests under Mono on a display and prints
# "N passed, N failed"; exits non-zero when a test fails or none ran.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/UpdateMSExcel.Tests/UpdateMSExcel.Tests.vbproj -nologo -v q
source tests/display.sh
out=tests/UpdateMSExcel.Tests/bin/Debug/net48
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
rm -f "$out/results.xml"
# The runner gets a HOME of its own, so Mono's dialog state and registry start from their defaults
# on every run and the user's ~/.mono is left alone.
home=$(mktemp -d)
HOME="$home" timeout 1200 mono "$runner" "$out/UpdateMSExcel.Tests.dll" -noappdomain -xml "$out/results.xml" || true
rm -rf "$home"
python3 - "$out/results.xml" <<'PY'
import os, sys, xml.etree.ElementTree as ET
if not os.path.exists(sys.argv[1]):
    sys.exit(print("0 passed, 0 failed") or 1)  # the runner hung or crashed
a = ET.parse(sys.argv[1]).getroot().find("assembly")
total, failed = int(a.get("total")), int(a.get("failed")) + int(a.get("errors"))
print(f"{total - failed - int(a.get('skipped'))} passed, {failed} failed")
sys.exit(1 if failed or total == 0 else 0)
PY
