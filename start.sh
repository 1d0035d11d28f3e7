#!/usr/bin/env bash
# Starts the stand-in database (loading the sample the first time), builds MT0573 and starts it from
# its output folder; under Xvfb when there is no display.
set -euo pipefail
cd "$(dirname "$0")"
stubs/db/setup.sh
dotnet build src/MT0573.vbproj -nologo -v q
cd src/bin/Debug/net48
export MONO_IOMAP=all
if [ -z "${DISPLAY:-}" ]; then
    exec xvfb-run -a -s "-screen 0 1280x1024x24" mono MT0573.exe
fi
exec mono MT0573.exe
