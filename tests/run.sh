#!/usr/bin/env bash
# The README's test command: sets the machine up (stubs/setup.sh), builds everything and runs all
# the tests under Mono and Xvfb, with HOME, WINDIR and ODBCINI (the user's ODBC data sources) in a
# fresh temporary folder. Ends with "N passed, N failed"; exits non-zero when a test fails.
set -euo pipefail
top=$(cd "$(dirname "$0")/.." && pwd)
bash "$top/stubs/setup.sh"
dotnet build "$top/tests/Tests.vbproj" -nologo -v q
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.22.0/tools/nunit3-console.exe
export HOME=$(mktemp -d) WINDIR ODBCINI
ODBCINI=$HOME/.odbc.ini
WINDIR=$HOME/windows
bash "$top/stubs/setup.sh" # again, for this WINDIR
cd "$top/tests/bin/Debug/net48"
set +e
xvfb-run -a mono "$runner" Tests.dll --inprocess --noresult --timeout=60000 "$@" 2>&1 | tee "$HOME/nunit.log"
rc=${PIPESTATUS[0]}
sed -n 's/^ *Test Count: [0-9]*, Passed: \([0-9]*\), Failed: \([0-9]*\).*/\1 passed, \2 failed/p' "$HOME/nunit.log"
exit $rc
