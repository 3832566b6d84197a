#!/bin/bash
# Builds everything and runs all tests under Mono; the last line is "N passed, N failed".
# Needs an X display (DISPLAY) for the forms.
set -eo pipefail
cd "$(dirname "$0")"
dotnet build ReceiptPrinter.slnx -nologo -v q
export MONO_IOMAP=all
# The runner copy in upd.Tests: the updater works in the folder of the program that runs it.
runner=tests/upd.Tests/bin/Debug/net48/xunit.console.exe
log=$(mktemp)
set +e
timeout 1200 mono "$runner" tests/*/bin/Debug/net48/*.Tests.dll -noshadow 2>&1 | tee "$log"
set -e
# One assembly: "Total: T, Errors: E, Failed: F, Skipped: S"; several: "GRAND TOTAL: T E F S ...".
read -r total failed skipped < <(grep -E "GRAND TOTAL|Total:" "$log" | tail -1 | sed 's/([^)]*)//g' |
  grep -oE "[0-9]+(\.[0-9]+s)?" | grep -v s | tr '\n' ' ' | awk '{print $1, $2 + $3, $4}')
echo "$(( total - failed - skipped )) passed, $failed failed"
[ -n "$total" ] && [ "$failed" -eq 0 ]
