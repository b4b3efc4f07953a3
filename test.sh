#!/usr/bin/env bash
# Builds PRIRAREN and runs all its tests under Mono, installing Debian's mono-complete when missing.
set -euo pipefail
cd "$(dirname "$0")"
if ! command -v mono >/dev/null; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete
fi
export MONO_IOMAP=all
dotnet test tests/PRIRAREN.Tests.vbproj
