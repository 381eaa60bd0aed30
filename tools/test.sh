#!/usr/bin/env bash
# Installs what is missing (as root), builds every project and runs every test under Mono and Xvfb.
# Prints the runners' summaries and, last, "N passed, N failed"; exits non-zero when a test fails.
set -euo pipefail
cd "$(dirname "$0")/.."
bash tools/setup.sh
dotnet build IMS.sln -v q -nologo
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net452/xunit.console.exe"
scratch="$(mktemp -d)"
trap 'rm -rf "$scratch"' EXIT
passed=0; failed=0
for dll in tests/Atalasoft.Tests/bin/Debug/Atalasoft.Tests.dll tests/IMS.Tests/bin/Debug/IMS.Tests.dll; do
  [ -f "$dll" ] || continue
  out="$scratch/$(basename "$dll").log"
  HOME="$scratch/home" MONO_IOMAP=all TMPDIR="$scratch" timeout 1200 xvfb-run -a mono "$runner" "$dll" -noappdomain -parallel none 2>&1 | tee "$out" || true
  line=$(grep -E "Total: [0-9]+" "$out" | tail -1)
  if [ -z "$line" ]; then echo "no summary from $dll"; failed=$((failed + 1)); continue; fi
  total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$line")
  errs=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$line")
  fail=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$line")
  skip=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$line")
  passed=$((passed + total - errs - fail - skip)); failed=$((failed + errs + fail))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
