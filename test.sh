#!/usr/bin/env bash
# Builds the whole suite and runs every test assembly under mono with the xunit console runner,
# under Xvfb (forms need a display). Last line: "N passed, N failed".
set -u
cd "$(dirname "$0")"
dotnet build Suite.slnx -nologo -v q || exit 1
source stubs/env.sh
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
assemblies=$(ls tests/*/bin/Debug/*.Tests.dll)
xvfb-run -a mono "$runner" $assemblies -noshadow -parallel none 2>&1 | tee /tmp/suite-tests.log
rc=${PIPESTATUS[0]}
total=0; failed=0; runs=0
while read -r t e f s; do
  runs=$((runs + 1)); total=$((total + t - s)); failed=$((failed + e + f))
done < <(sed -nE 's/.*Total: *([0-9]+), Errors: *([0-9]+), Failed: *([0-9]+), Skipped: *([0-9]+).*/\1 \2 \3 \4/p' /tmp/suite-tests.log)
[ "$runs" = 0 ] && failed=1
echo "$((total - failed)) passed, $failed failed"
[ "$rc" = 0 ] && [ "$failed" = 0 ]
