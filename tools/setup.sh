#!/usr/bin/env bash
# Installs (as root, from Debian's packages) what the build and the runs need when it is missing,
# then restores the NuGet packages.
set -euo pipefail
cd "$(dirname "$0")/.."
pkgs="mono-runtime mono-devel libmono-system-windows-forms4.0-cil libgdiplus xvfb xauth fonts-dejavu-core gcc"
missing=""
for p in $pkgs; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
if [ -n "$missing" ]; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q --no-install-recommends $missing
fi
dotnet restore IMS.sln -v q
