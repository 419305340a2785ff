#!/usr/bin/env bash
# Builds and starts the program under Mono, with Xvfb only where no display is set.
set -eo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build src/JallavikMacchine.vbproj -nologo -v q -clp:ErrorsOnly
dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q -clp:ErrorsOnly
# the SQL Server stand-in on a free loopback port, its databases kept in ./data; stopped at the end
log=$(mktemp)
mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe 0 data >"$log" 2>&1 &
srv=$!
trap 'kill $srv 2>/dev/null; rm -f "$log"' EXIT
for i in $(seq 100); do port=$(grep -oP '127\.0\.0\.1:\K[0-9]+' "$log") && break; sleep 0.1; done
export JALLAVIK_SQL_PORT=$port
run=(mono src/bin/Debug/net48/JallavikMacchine.exe "$@")
if [ -z "$DISPLAY" ]; then xvfb-run -a -s "-screen 0 1280x1024x24" "${run[@]}"; else "${run[@]}"; fi
