#!/usr/bin/env bash
# Builds every part and runs the VB tests under Mono.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build OrderFulfilment.slnx -nologo -v q
mono tests/bin/Tests.exe "$@"
