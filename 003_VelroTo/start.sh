#!/usr/bin/env bash
# Starts the settings tool on the current DISPLAY. The build puts the picture window and the snow
# stand-in beside the tool as native programs (src/Helpers.targets). Mono's registry has no Run key
# until one is made, and Windows always has it, so it is made here. MONO_IOMAP lets the tool's paths
# with "\" work.
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
dotnet build "$here/src/VelroTo.csproj"
mkdir -p "$HOME/.mono/registry/CurrentUser/software/microsoft/windows/currentversion/run"
cd "$here/src/bin/Debug/net48"
MONO_IOMAP=all exec mono VelroTo.exe
