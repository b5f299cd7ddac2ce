#!/usr/bin/env bash
# Builds every part into bin/ and runs the tests under Mono; prints the runner's summary and fails when a test fails.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build BackEnd.sln -nologo -v q -clp:ErrorsOnly
# The native stand-ins (stubs/Native) beside the programs and the tests: Mono loads libX.so for X.dll.
for dir in bin tests/bin; do
  for lib in TSDLLDriver JL_ISP kernel32 imm32 user32; do gcc -shared -fPIC -O2 -o "$dir/lib$lib.so" "stubs/Native/$lib.c"; done
done
[ "${1:-}" = "--no-test" ] && exit 0
# The SQL Server stand-in's tests need PostgreSQL (Debian's package) with the login sa/sa.
bash stubs/SqlServer/pg-start.sh
# The runner runs from tests/bin, so that Application.StartupPath is the folder the build fills with the data files.
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* tests/bin/
summary=$(mktemp)
set +e
xvfb-run -a mono tests/bin/xunit.console.exe tests/bin/Tests.dll -noshadow -parallel none | tee "$summary"
rc=${PIPESTATUS[0]}
set -e
line=$(grep -a "Tests  Total:" "$summary" | tail -1)
rm -f "$summary"
total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$line")
failed=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$line")
errors=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$line")
skipped=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$line")
echo "$((total - failed - skipped)) passed, $((failed + errors)) failed"
exit "$rc"
