#!/usr/bin/env bash
# Builds everything and runs the xunit tests on Mono under Xvfb against the test database.
set -euo pipefail
cd "$(dirname "$0")/.."

bash scripts/db.sh
dotnet build tests/H1201MT.Tests/H1201MT.Tests.vbproj -nologo -v q
# The runner is copied beside the tests, so that the program's start folder (Application.StartupPath,
# where it looks for INI\) is the test folder when a test starts the program in this process.
bin=tests/H1201MT.Tests/bin/Debug/net48
cp "$HOME"/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.* "$bin"/
out=$(mktemp)
set +e
(cd "$bin" && MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" mono xunit.console.exe \
  H1201MT.Tests.dll -parallel none -noshadow) 2>&1 | tee "$out"
rc=${PIPESTATUS[0]}
set -e
total=$(grep -oP 'Total: \K[0-9]+' "$out" | tail -1)
failed=$(grep -oP 'Failed: \K[0-9]+' "$out" | tail -1)
errors=$(grep -oP 'Errors: \K[0-9]+' "$out" | tail -1)
skipped=$(grep -oP 'Skipped: \K[0-9]+' "$out" | tail -1)
rm -f "$out"
if [ -z "$total" ] || [ "$total" = 0 ]; then echo "no test ran"; exit 1; fi
echo "tests: $((total - failed - skipped)) passed, $((failed + errors)) failed, $skipped skipped"
exit "$rc"
