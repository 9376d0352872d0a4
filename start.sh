#!/usr/bin/env bash
# Builds Séquoia, starts the database stand-in and runs the program under Mono on the demo base.
# The display comes from DISPLAY; without one, xvfb-run gives the program a virtual screen.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
out=$here/src/bin/Debug/net48
data=${SEQUOIA_DATA:-$here/.data}
dotnet build "$here/src/Sequoia.vbproj" -nologo -v q
bash "$here/stubs/sqlserver/start.sh" "$data"
printf '\n\n127.0.0.1,54329/SQPX_DEMO\n' > "$out/Config.txt"
# The download server of the data set of the version (setting FtpSequoia, 127.0.0.1:8026).
bash "$here/stubs/download/serve.sh" & srv=$!
trap 'kill $srv' EXIT
# The mail sink behind parameter "Serveur SMTP" (127.0.0.1:8025), when python3-aiosmtpd is there.
if /usr/bin/python3 -c 'import aiosmtpd' 2>/dev/null; then
  /usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:8025 -c aiosmtpd.handlers.Mailbox "$data/mail" & sink=$!
  trap 'kill $srv $sink' EXIT
fi
export MONO_IOMAP=all MONO_WINFORMS_XIM_STYLE=disabled
cd "$out"
if [ -n "${DISPLAY:-}" ]; then mono Sequoia.exe; else xvfb-run -a mono Sequoia.exe; fi
