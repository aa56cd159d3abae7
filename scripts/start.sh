#!/usr/bin/env bash
# Sets up the database (role, databases, schema, sample data), builds the program and starts it
# on Mono. Without a display it runs inside xvfb-run.
set -euo pipefail
cd "$(dirname "$0")/.."

bash scripts/db.sh
dotnet build src/H1201MT.vbproj -nologo -v q
exe=src/bin/Debug/net48/H1201MT.exe
if [ -n "${DISPLAY:-}" ]; then
  MONO_IOMAP=all mono "$exe"
else
  MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" mono "$exe"
fi
