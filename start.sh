#!/usr/bin/env bash
# Builds and starts the program under Mono, with Xvfb only where no display is set.
set -eo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build src/JallavikMacchine.vbproj -nologo -v q -clp:ErrorsOnly
run=(mono src/bin/Debug/net48/JallavikMacchine.exe "$@")
if [ -z "$DISPLAY" ]; then exec xvfb-run -a -s "-screen 0 1280x1024x24" "${run[@]}"; else exec "${run[@]}"; fi
