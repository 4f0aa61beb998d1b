#!/usr/bin/env bash
# Builds every part and runs the VB tests under Mono.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build OrderFulfilment.slnx -nologo -v q
# The tests reach the databases through the SQL Server stand-in on 127.0.0.1:1433.
if ! pgrep -f stubs/sqlserver/tds_server.py >/dev/null; then
  python3 stubs/sqlserver/tds_server.py db FentaVex=IXVERA_Cust ZenveLin=IXVERA_Prod > /tmp/sqlserver-test.log 2>&1 & srv=$!
  trap "kill $srv" EXIT
  sleep 2
fi
mono tests/bin/Tests.exe "$@"
