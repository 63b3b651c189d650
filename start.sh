#!/usr/bin/env bash
# Starts the sample database, builds the program and runs it (in a virtual display when there is
# no screen). Arguments go to the program as its command line, e.g. ./start.sh 3,X
set -euo pipefail
cd "$(dirname "$0")"
bash stubs/db/start.sh
dotnet build src/YA0231.vbproj -nologo -v q
cd src/bin/Debug/net48
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then exec mono YA0231.exe "$@"; fi
exec xvfb-run -a -s "-screen 0 1280x1024x24" mono YA0231.exe "$@"
