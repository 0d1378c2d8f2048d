#!/usr/bin/env bash
# Builds everything and runs all tests; starts MariaDB (services.sh) when it is not running.
set -euo pipefail
cd "$(dirname "$0")"
source ./services.sh
dotnet build BackEnd.slnx -nologo -v q
xvfb-run -a mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe tests/bin/Debug/Tests.dll -parallel none
