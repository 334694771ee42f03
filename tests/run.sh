#!/bin/bash
# Builds the program, its stand-ins and the tests, runs the tests under Mono on a virtual
# display, and ends with the line "N passed, N failed".
set -o pipefail
cd "$(dirname "$0")/.."
sh stubs/build.sh || exit 1
dotnet build tests -c Release -v q -nologo || exit 1
export MONO_IOMAP=all LD_LIBRARY_PATH="$PWD/stubs/bin" PATH="$PWD/stubs:$PATH"
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
# Mono's Windows Forms can crash while finalizing at exit before the runner prints its summary;
# such a run, with no summary, is run once more.
for try in 1 2; do
    timeout 900 xvfb-run -a mono "$runner" tests/bin/Release/net48/zenrovia.Tests.dll -parallel none -noappdomain | tee /tmp/zenrovia-tests.log
    rc=$?
    line=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' /tmp/zenrovia-tests.log)
    [ -n "$line" ] && break
done
set -- $(echo "$line" | tr -dc '0-9 ')
total=${1:-0}; bad=$(( ${2:-0} + ${3:-0} ))
echo "$(( total - bad - ${4:-0} )) passed, $bad failed"
[ "$rc" = 0 ] && [ "$total" -gt 0 ]
