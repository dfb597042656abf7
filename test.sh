#!/usr/bin/env bash
# Builds the solution and runs the tests under Mono (exit code = result).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build TorneTix.sln -nologo -v q -clp:ErrorsOnly
RUNNER=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48 2>/dev/null || true)
export MONO_IOMAP=all
xvfb-run -a mono "$RUNNER/xunit.console.exe" tests/TorneTix.Tests/bin/Debug/net48/TorneTix.Tests.dll -noshadow -parallel none "$@"
