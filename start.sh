#!/usr/bin/env bash
# Builds Séquoia, starts the database stand-in and runs the program under Mono on the demo base.
# The display comes from DISPLAY; without one, xvfb-run gives the program a virtual screen.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
out=$here/src/bin/Debug/net48
dotnet build "$here/src/Sequoia.vbproj" -nologo -v q
bash "$here/stubs/sqlserver/start.sh" "${SEQUOIA_DATA:-$here/.data}"
printf '\n\n127.0.0.1,54329/SQPX_DEMO\n' > "$out/Config.txt"
export MONO_IOMAP=all MONO_WINFORMS_XIM_STYLE=disabled
cd "$out"
if [ -n "${DISPLAY:-}" ]; then exec mono Sequoia.exe; else exec xvfb-run -a mono Sequoia.exe; fi
