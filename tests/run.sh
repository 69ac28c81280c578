#!/usr/bin/env bash
# Builds the plug-in, its stand-ins and the tests, starts the stand-in database, and runs the tests
# under Xvfb with a window manager (the detail dialog checks its data when it is first activated).
set -euo pipefail
cd "$(dirname "$0")/.."
bash stubs/db/start.sh
dotnet build tests/IntegrazioneAUA.Tests.vbproj -nologo -v q
export MONO_IOMAP=all
log=$(mktemp)
status=0
xvfb-run -a -s "-screen 0 1700x900x24" sh -c 'openbox >/dev/null 2>&1 & sleep 1; dotnet test tests/IntegrazioneAUA.Tests.vbproj --no-build' 2>&1 | tee "$log" || status=$?
sed -n 's/^.*Failed: *\([0-9]*\), Passed: *\([0-9]*\).*$/\2 passed, \1 failed/p' "$log" | tail -n 1
rm -f "$log"
exit $status
