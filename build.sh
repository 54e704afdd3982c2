#!/bin/bash
# Builds every project of all.slnx: the programs and the stubs they need land in out/.
# "./build.sh test" then runs every test assembly, each with the xunit console runner in its own
# folder, under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
if [ "${1:-}" != run-tests ]; then
  dotnet build all.slnx -c Release -nologo -v q
  [ "${1:-}" = test ] || exit 0
  # -noreset: the X server would otherwise reset whenever its last client leaves, and a program
  # started in that moment cannot open the display.
  exec xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" "$0" run-tests
fi
export MONO_IOMAP=all
status=0
for t in */tests/*/bin/Release/net48/*Tests.exe */tests/*/bin/Release/net48/*Tests.dll; do
  [ -e "$t" ] || continue
  mono "$(dirname "$t")/xunit.console.exe" "$t" -noshadow || status=1
done
exit $status
