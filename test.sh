#!/usr/bin/env bash
# Builds everything and runs all tests: starts MariaDB (start-db.sh) and, for the run, the Lengow
# web service stand-in at the address that tests/App.config names.
set -euo pipefail
cd "$(dirname "$0")"
./start-db.sh
dotnet build extLengowProcess.slnx
mono stubs/LengowWs/bin/Debug/net48/LengowWs.exe 8731 >/dev/null &
WS=$!
trap 'kill $WS 2>/dev/null || true' EXIT
for _ in $(seq 50); do (echo > /dev/tcp/127.0.0.1/8731) 2>/dev/null && break; sleep 0.2; done
dotnet test extLengowProcess.slnx --no-build
