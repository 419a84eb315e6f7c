#!/usr/bin/env bash
# Installs what is missing, builds garvoDex and its tests, and runs all tests under Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
./build.sh xvfb xauth lhasa
export MONO_IOMAP=all
export PATH="$PWD/stubs:$PATH"
export LD_LIBRARY_PATH="$PWD/stubs/lib${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
dotnet build tests/garvoDex.Tests.vbproj -nologo -v quiet
log=$(mktemp)
status=0
timeout 1500 xvfb-run -a -s "-screen 0 1024x768x24" dotnet test tests/garvoDex.Tests.vbproj --no-build 2>&1 | tee "$log" || status=$?
sed -n 's/.*Failed: *\([0-9]*\), Passed: *\([0-9]*\).*/\2 passed, \1 failed/p' "$log" | tail -1
rm -f "$log"
exit $status
