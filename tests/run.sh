#!/usr/bin/env bash
# Builds the program and its tests, runs the tests under Mono and Xvfb, ends on "N passed, N failed".
set -e
cd "$(dirname "$0")/.."
dotnet build tests/XRB.Tests.vbproj -nologo -v q
export MONO_IOMAP=all LC_ALL=ru_RU.UTF-8
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
set +e
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/bin/Debug/net48/XRB.Tests.dll -noshadow "$@" | tee tests/bin/tests.log
rc=${PIPESTATUS[0]}
set -e
summary=$(grep -o "Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*" tests/bin/tests.log | tail -1)
read -r total errors failed skipped <<< "$(echo "$summary" | grep -o "[0-9]\+" | tr '\n' ' ')"
echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed"
exit $rc
