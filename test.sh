#!/usr/bin/env bash
# Builds PRIRAREN, its SQL Server stand-in and its example, and runs all the tests under Mono,
# installing Debian's mono-complete when it is missing.
# The tests that need a database reach the SQL Server stand-in of stubs/, started here on a free
# port of 127.0.0.1 with a new database made from src/Schema.sql, and stopped at the end.
set -euo pipefail
cd "$(dirname "$0")"
if ! command -v mono >/dev/null; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete
fi
export MONO_IOMAP=all
dotnet build stubs/SqlServerStandIn -c Release
dotnet build example -c Release
port=$((20000 + RANDOM % 20000))
while (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null; do port=$((port + 1)); done
db=$(mktemp -d)/priraren.db
mono stubs/SqlServerStandIn/bin/Release/net48/SqlServerStandIn.exe "$port" src/Schema.sql "$db" &
trap 'kill $!' EXIT
for _ in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done
PRIRAREN_STANDIN_PORT=$port dotnet test tests/PRIRAREN.Tests.vbproj
