#!/usr/bin/env bash
# Builds the program and its tests, starts MariaDB (db/mariadb.sh) and a display when none is set,
# runs the tests under Mono and prints 'N passed, N failed'.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build tests/OBVANIA.Tests/OBVANIA.Tests.vbproj -nologo -v q
bash db/mariadb.sh
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  trap 'kill $! 2>/dev/null' EXIT
  export DISPLAY=:97
  sleep 1
fi
runner=$(ls -d ~/.nuget/packages/nunit.consolerunner/3.16.3/tools)
out=tests/OBVANIA.Tests/bin/Debug/net48
set +e
timeout 1200 mono "$runner/nunit3-console.exe" "$out/OBVANIA.Tests.dll" --noresult --work="$out" "$@" | tee "$out/run.log"
status=${PIPESTATUS[0]}
set -e
summary=$(grep -m1 "Test Count:" "$out/run.log" || true)
passed=$(sed -n 's/.*Passed: \([0-9]*\).*/\1/p' <<<"$summary")
failed=$(sed -n 's/.*Failed: \([0-9]*\).*/\1/p' <<<"$summary")
echo "${passed:-0} passed, ${failed:-1} failed"
exit "$status"
