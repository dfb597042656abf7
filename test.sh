#!/usr/bin/env bash
# Builds the solution and runs the tests under Mono (exit code = result).
set -uo pipefail
cd "$(dirname "$0")"
dotnet build TorneTix.sln -nologo -v q -clp:ErrorsOnly || exit 1
RUNNER=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48 2>/dev/null || true)
export MONO_IOMAP=all
# The program keeps its settings in the user registry (a folder under $HOME with Mono): each run starts with none.
export HOME=$(mktemp -d)
RESULT=$(mktemp)
xvfb-run -a mono "$RUNNER/xunit.console.exe" tests/TorneTix.Tests/bin/Debug/net48/TorneTix.Tests.dll -noshadow -parallel none -xml "$RESULT" "$@"
CODE=$?
python3 - "$RESULT" <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    a = ET.parse(sys.argv[1]).getroot().find("assembly")
    print(f"{int(a.get('passed'))} passed, {int(a.get('failed')) + int(a.get('errors') or 0)} failed, {int(a.get('skipped'))} skipped")
except Exception:
    pass
PY
rm -f "$RESULT"
exit $CODE
