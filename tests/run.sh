#!/bin/bash
# The test command: builds the tests, starts ValneTia and its stand-ins (start.sh), runs every
# test under Mono with xunit's console runner, and stops the program again.
set -e
ROOT="$(cd "$(dirname "$0")/.." && pwd)"
dotnet build "$ROOT/tests/ValneTia.Tests/ValneTia.Tests.vbproj" -nologo -v q
PACKAGES="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')"
"$ROOT/start.sh"
trap '"$ROOT/start.sh" stop' EXIT
cd "$ROOT/tests/ValneTia.Tests/bin/Debug/net48"
mono "$PACKAGES/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" ValneTia.Tests.dll -noshadow
