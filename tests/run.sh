#!/usr/bin/env bash
# Builds everything, then runs all the tests under Mono; needs a display (DISPLAY, e.g. Xvfb).
# Its last line reads "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")/.."
./build.sh || exit 1
runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
export MONO_IOMAP=all
# The tests expect the invariant culture and a device language of English, unless they set another.
export LC_ALL=C
unset LANG LC_MESSAGES
# The tests' registry (LocalMachine) is a fresh one.
export MONO_REGISTRY_PATH=$(mktemp -d)
mono "$runner" tests/bin/Tests.dll -noappdomain -parallel none -nologo | tee /tmp/weekplanner-tests.log
status=${PIPESTATUS[0]}
summary=$(grep -E "Total: [0-9]+" /tmp/weekplanner-tests.log | tail -1)
total=$(echo "$summary" | sed -E 's/.*Total: ([0-9]+).*/\1/')
failed=$(echo "$summary" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
errors=$(echo "$summary" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
skipped=$(echo "$summary" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
echo "$((${total:-0} - ${failed:-0} - ${skipped:-0})) passed, $((${failed:-0} + ${errors:-0})) failed"
[ "$status" -eq 0 ] && [ -n "$summary" ]
