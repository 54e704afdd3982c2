#!/bin/bash
# Builds every project of all.slnx: the programs and the stubs they need land in out/.
# "./build.sh test" then runs every test assembly with xunit's console runner under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build all.slnx -c Release -nologo -v q
[ "${1:-}" = test ] || exit 0
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
shopt -s nullglob
tests=(*/tests/*/bin/Release/net48/*Tests.exe */tests/*/bin/Release/net48/*Tests.dll)
export MONO_IOMAP=all
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "${tests[@]}" -noshadow
