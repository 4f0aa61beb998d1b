#!/usr/bin/env bash
# Builds every part and runs the VB tests under Mono, with the program started (./start.sh) so
# that the tests reach the databases and web services; stops it again if it started it here.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build OrderFulfilment.slnx -nologo -v q
if ! pgrep -f stubs/sqlserver/tds_server.py >/dev/null; then
  ./start.sh >/dev/null
  trap "./start.sh stop" EXIT
  sleep 2
fi
mono tests/bin/Tests.exe "$@"
