#!/usr/bin/env bash
# Builds everything and runs the tests under Xvfb; ends with the line "N passed, N failed".
set -o pipefail
cd "$(dirname "$0")"
dotnet build tests/Tests.vbproj -nologo -v q || exit 1
cd out/bin
xvfb-run -a mono xunit.console.exe Tests.dll -noshadow -appdomains denied -parallel none "$@" 2>&1 | tee ../test.log
status=$?
summary=$(grep -E "Total: [0-9]+" ../test.log | tail -n 1)
passed=$(sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \3 \4 \2/' <<<"$summary")
read -r total failed skipped errors <<<"$passed"
echo "$((total - failed - skipped)) passed, $failed failed"
[ "$status" -eq 0 ] && [ "${total:-0}" -gt 0 ]
