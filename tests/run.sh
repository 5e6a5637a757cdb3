#!/bin/bash
# Builds the program and its tests, starts the stand-ins with fresh seed data, and runs the tests
# under Mono (with Xvfb where there is no display).
set -e
cd "$(dirname "$0")/.."
export MONO_IOMAP=all NTLM_USER_FILE="$PWD/stubs/tds/ntlm-users" WMI_DATA_FILE="$PWD/stubs/System.Management/instances.txt"
dotnet build tests/MigrationUtilityV3.Tests.vbproj -v q -nologo
bash stubs/start.sh
if [ -z "$DISPLAY" ]; then
  Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  export DISPLAY=:97
fi
cd tests/bin/Debug/net48
rc=0
mono "$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" MigrationUtilityV3.Tests.dll -noshadow > xunit.out 2>&1 || rc=$?
cat xunit.out
read -r t e f < <(sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' xunit.out)
[ -n "$t" ] && echo "$((t-e-f)) passed, $((e+f)) failed"
[ -n "$t" ] && [ "$rc" = 0 ]
