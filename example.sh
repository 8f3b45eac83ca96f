#!/usr/bin/env bash
# Runs the example host program with the arguments given, on a checkout built by
# `dotnet build extLengowProcess.slnx`; starts MariaDB and the Lengow web service stand-in first
# when they are not running.
set -euo pipefail
cd "$(dirname "$0")"
./start-db.sh
if ! (echo > /dev/tcp/127.0.0.1/8731) 2>/dev/null; then
  nohup mono stubs/LengowWs/bin/Debug/net48/LengowWs.exe 8731 >.run/lengowws.log 2>&1 &
  for _ in $(seq 50); do (echo > /dev/tcp/127.0.0.1/8731) 2>/dev/null && break; sleep 0.2; done
fi
exec mono example/bin/Debug/net48/Example.exe "$@"
