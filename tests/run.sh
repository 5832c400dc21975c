#!/bin/bash
# Builds the solution and runs every test under Mono inside Xvfb; the last line reads
# "N passed, N failed".
set -o pipefail
cd "$(dirname "$0")/.."
dotnet build FileSavvy.slnx -v q -nologo || exit 1
export MONO_IOMAP=all MONO_MANAGED_WATCHER=1 ComSpec="$PWD/stubs/commands/cmd" PATH="$PWD/stubs/commands:$PATH"
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
out=$(mktemp)
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/bin/Debug/net48/FileSavvy.Tests.dll -parallel none -noappdomain "$@" 2>&1 | tee "$out"
total=$(grep -oP 'Total: \K[0-9]+' "$out" | tail -1); failed=$(grep -oP 'Failed: \K[0-9]+' "$out" | tail -1)
errors=$(grep -oP 'Errors: \K[0-9]+' "$out" | tail -1); skipped=$(grep -oP 'Skipped: \K[0-9]+' "$out" | tail -1)
total=${total:-0}; failed=$(( ${failed:-0} + ${errors:-1} ))
echo "$(( total - failed - ${skipped:-0} )) passed, $failed failed"
[ "$total" -gt 0 ] && [ "$failed" -eq 0 ]
