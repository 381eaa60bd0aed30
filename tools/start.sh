#!/usr/bin/env bash
# Starts the engine host example on a mailbox folder. When its program is missing or older than the
# sources, installs what is missing and builds it first; then runs it under Mono (under Xvfb when there
# is no display). Commands come from the keyboard or a piped script.
set -euo pipefail
[ $# -eq 1 ] || { echo "usage: bash tools/start.sh <mailbox folder>" >&2; exit 2; }
mailbox="$(realpath -m "$1")"
cd "$(dirname "$0")/.."
exe=stubs/EngineHost/bin/Debug/EngineHost.exe
if [ ! -f "$exe" ] || [ -n "$(find IMS IMSProp ElnetoShared stubs \( -name bin -o -name obj \) -prune -o -type f -newer "$exe" -print -quit)" ]; then
  bash tools/setup.sh >&2
  dotnet build stubs/EngineHost/EngineHost.vbproj -v q -nologo >&2
fi
run=(mono "$exe" "$mailbox")
[ -n "${DISPLAY:-}" ] || run=(xvfb-run -a "${run[@]}")
MONO_IOMAP=all exec "${run[@]}"
