#!/usr/bin/env bash
# Builds everything and runs all tests; starts MariaDB and the stand-ins (services.sh) when they
# are not running.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build BackEnd.slnx -nologo -v q
source ./services.sh
# The runner sits beside the tests, so that the program finds its settings beside the running exe.
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* tests/bin/Debug/
xvfb-run -a mono tests/bin/Debug/xunit.console.exe tests/bin/Debug/Tests.dll -parallel none
