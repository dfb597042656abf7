#!/usr/bin/env bash
# Builds the solution and runs the tests under Mono (exit code = result).
set -uo pipefail
cd "$(dirname "$0")"
dotnet build TorneTix.sln -nologo -v q -clp:ErrorsOnly || exit 1
RUNNER=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48 2>/dev/null || true)
export MONO_IOMAP=all
# The program keeps its settings in the user registry (a folder under $HOME with Mono): each run starts with none.
# The machine registry (the host's own keys, written at its start) is the run's own too, as other runs share the machine's.
export HOME=$(mktemp -d) MONO_REGISTRY_PATH=$(mktemp -d)
RESULT=$(mktemp); LOG=$(mktemp)
# The tests run in the runner's own AppDomain, where the plug-in sees no managed entry assembly, as in the CAD host.
# Unloading that AppDomain under Mono can hang on threads the forms and local servers leave behind: once every test
# has finished and the runner has not ended within a minute, it is stopped and the result read from its per-test lines.
xvfb-run -a mono "$RUNNER/xunit.console.exe" tests/TorneTix.Tests/bin/Debug/net48/TorneTix.Tests.dll -noshadow -parallel none -verbose -xml "$RESULT" "$@" > "$LOG" 2>&1 &
PID=$!
tail -f "$LOG" --pid=$PID 2>/dev/null | grep -v -E "\[(STARTING|FINISHED)\]" &
WAITED=0; DONE=0
while kill -0 $PID 2>/dev/null; do
  sleep 2; WAITED=$((WAITED+2))
  if grep -q "^  Finished:    TorneTix.Tests" "$LOG"; then DONE=$((DONE+2)); fi
  if [ $DONE -ge 60 ] || [ $WAITED -ge 2400 ]; then pkill -9 -P $PID 2>/dev/null; kill -9 $PID 2>/dev/null; break; fi
done
wait $PID 2>/dev/null; CODE=$?
sleep 1
python3 - "$RESULT" "$LOG" <<'PY'
import sys, re, xml.etree.ElementTree as ET
try:
    a = ET.parse(sys.argv[1]).getroot().find("assembly")
    p, f, s = int(a.get('passed')), int(a.get('failed')) + int(a.get('errors') or 0), int(a.get('skipped'))
except Exception:
    log = open(sys.argv[2], errors='replace').read()
    fin = len(re.findall(r'\[FINISHED\]', log)); f = len(re.findall(r'^\s+\S+ \[FAIL\]', log, re.M)); s = len(re.findall(r'^\s+\S+ \[SKIP\]', log, re.M))
    if 'Finished:    TorneTix.Tests' not in log: f += 1
    p = fin - f - s
print(f"{p} passed, {f} failed, {s} skipped")
sys.exit(1 if f else 0)
PY
PYCODE=$?
rm -f "$RESULT" "$LOG"
exit $PYCODE
