#!/usr/bin/env bash
# Builds the program, its stubs and its tests, then runs the tests under Mono (Xvfb for the forms).
# The last line says "N passed, N failed"; the exit code is non-zero when the build or a test fails.
set -eo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build JallavikMacchine.slnx -nologo -v q -clp:ErrorsOnly
pkgs=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$pkgs/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# the SQL Server stand-in on a free loopback port, with a fresh data folder; stopped at the end
data=$(mktemp -d); log=$(mktemp)
mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe 0 "$data" >"$log" 2>&1 &
srv=$!
# the tests' own machine-wide Mono registry (HKLM) and home folder (user settings, HKCU), so every run starts as on a
# machine where the tests never ran and none writes the machine's or the user's; removed at the end
reg=$(mktemp -d); home=$(mktemp -d)
export MONO_REGISTRY_PATH=$reg
trap 'kill $srv 2>/dev/null; rm -rf "$data" "$log" "$reg" "$home"' EXIT
for i in $(seq 100); do port=$(grep -oP '127\.0\.0\.1:\K[0-9]+' "$log") && break; sleep 0.1; done
export JALLAVIK_SQL_PORT=$port
out=$(mktemp)
set +e
# the runner is copied beside Tests.dll, so that Application.StartupPath is the folder holding Resources\
cp -u "$(dirname "$runner")"/* tests/bin/Debug/net48/
(cd tests/bin/Debug/net48 && HOME=$home XDG_DATA_HOME= XDG_CONFIG_HOME= xvfb-run -a mono ./xunit.console.exe Tests.dll -noshadow -noappdomain) 2>&1 | tee "$out"
set -e
total=$(grep -oP 'Total: \K[0-9]+' "$out" | tail -1)
failed=$(grep -oP 'Failed: \K[0-9]+' "$out" | tail -1)
errors=$(grep -oP 'Errors: \K[0-9]+' "$out" | tail -1)
skipped=$(grep -oP 'Skipped: \K[0-9]+' "$out" | tail -1)
rm -f "$out"
if [ -z "$total" ]; then echo "0 passed, 1 failed"; exit 1; fi
failed=$((failed + errors))
echo "$((total - failed - skipped)) passed, $failed failed"
[ "$failed" -eq 0 ]
