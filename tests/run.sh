#!/usr/bin/env bash
# Builds the program and its tests, starts MariaDB (db/mariadb.sh), runs the tests under Mono on a
# display of their own (xvfb-run) and prints 'N passed, N failed'. Arguments go to nunit3-console.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build tests/OBVANIA.Tests/OBVANIA.Tests.vbproj -nologo -v q
bash db/mariadb.sh
runner="$(dotnet nuget locals global-packages --list | sed "s/^[^:]*: //")nunit.consolerunner/3.16.3/tools"
out=tests/OBVANIA.Tests/bin/Debug/net48
# Mono keeps its file dialog's state and the program's settings under HOME: each run starts from none.
home=$(mktemp -d)
set +e
HOME="$home" timeout 1200 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner/nunit3-console.exe" "$out/OBVANIA.Tests.dll" --noresult --work="$out" "$@" | tee "$out/run.log"
status=${PIPESTATUS[0]}
set -e
summary=$(grep -m1 "Test Count:" "$out/run.log" || true)
passed=$(sed -n 's/.*Passed: \([0-9]*\).*/\1/p' <<<"$summary")
failed=$(sed -n 's/.*Failed: \([0-9]*\).*/\1/p' <<<"$summary")
echo "${passed:-0} passed, ${failed:-1} failed"
exit "$status"
