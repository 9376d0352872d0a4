#!/usr/bin/env bash
# Builds the program and its tests, starts the database stand-in (base SQPX_TEST, reloaded) and
# runs the tests under Mono on a virtual screen. An argument filters the tests by name.
set -euo pipefail
here=$(cd "$(dirname "$0")/.." && pwd)
out=$here/tests/Sequoia.Tests/bin/Debug/net48
dotnet build "$here/tests/Sequoia.Tests/Sequoia.Tests.vbproj" -nologo -v q
bash "$here/stubs/sqlserver/start.sh" "${SEQUOIA_DATA:-$here/.data}" --reset SQPX_TEST
printf '\n\n127.0.0.1,54329/SQPX_TEST\n' > "$out/Config.txt"
export MONO_IOMAP=all MONO_WINFORMS_XIM_STYLE=disabled
cd "$out"
xvfb-run -a mono Sequoia.Tests.exe "$@"
