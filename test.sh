#!/usr/bin/env bash
# Starts the site on a fresh database (start.sh), then runs the tests under Mono with xunit's
# console runner; exits non-zero when a test fails.
set -euo pipefail
cd "$(dirname "$0")"
bash start.sh
dotnet build tests/Tests.vbproj -nologo -v q
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
set +e
mono "$runner" tests/bin/Tests.dll -noshadow | tee tests/bin/results.txt
status=${PIPESTATUS[0]}
set -e
# One plain closing line: "N passed, N failed, N skipped".
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' tests/bin/results.txt |
  while read -r total errors failed skipped; do echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed, $skipped skipped"; done
exit "$status"
