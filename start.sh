#!/usr/bin/env bash
# Starts the host stand-in with the plug-in; it reads the command line from standard input.
set -euo pipefail
cd "$(dirname "$0")"
[ -f stubs/Host/bin/Debug/net48/Host.exe ] || dotnet build stubs/Host/Host.vbproj -nologo -v q -clp:ErrorsOnly >&2
export MONO_IOMAP=all
exec xvfb-run -a mono stubs/Host/bin/Debug/net48/Host.exe "$@"
