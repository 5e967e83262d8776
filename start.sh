#!/usr/bin/env bash
# The README's start command: sets the machine up (stubs/setup.sh), builds LanroZa and starts it
# with its stand-ins, on this desktop or, with no DISPLAY, under Xvfb. Arguments go to LanroZa.
set -euo pipefail
top=$(cd "$(dirname "$0")" && pwd)
bash "$top/stubs/setup.sh"
dotnet build "$top/002_LanroZa/src/LanroZa.vbproj" -nologo -v q
export WINDIR=${WINDIR:-$top/stubs/windows}
cd "$top/002_LanroZa/src/bin/Debug/net48"
if [ -n "${DISPLAY:-}" ]; then exec mono LanroZa.exe "$@"; fi
exec xvfb-run -a mono LanroZa.exe "$@"
