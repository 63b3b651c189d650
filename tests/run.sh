#!/usr/bin/env bash
# Builds the program, the stand-ins and the tests, starts the sample database and runs every test
# with the xunit console runner under mono inside a virtual display.
set -euo pipefail
cd "$(dirname "$0")/.."
bash stubs/db/start.sh
dotnet build tests/YA0231.Tests.vbproj -nologo -v q
out=tests/bin/Debug/net48
cp -r "$(dirname "$(find ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472 -name xunit.console.exe)")"/. "$out/"
cd "$out"
set +e
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" mono xunit.console.exe YA0231.Tests.dll -parallel none -noappdomain "$@" | tee xunit.log
rc=${PIPESTATUS[0]}
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' xunit.log |
  while read -r t e f; do echo "$((t - e - f)) passed, $((e + f)) failed"; done
exit "$rc"
