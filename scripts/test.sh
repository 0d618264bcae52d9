#!/usr/bin/env bash
# Builds everything and runs the tests: starts the services, runs dotnet test, stops them again.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
trap 'scripts/services.sh stop' EXIT
scripts/services.sh start
dotnet test tests/RenbeVio.Accounting.Tests.vbproj -nologo "$@"
