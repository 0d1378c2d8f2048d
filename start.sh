#!/usr/bin/env bash
# Builds and starts the program (IPSupport.exe under Mono) with MariaDB and the stand-ins (services.sh) started.
# Without a display of its own it runs on a virtual one (xvfb-run).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build BackEnd.slnx -nologo -v q
source ./services.sh
if [ -n "${DISPLAY:-}" ]; then mono IPSupport/src/bin/Debug/IPSupport.exe
else xvfb-run -a mono IPSupport/src/bin/Debug/IPSupport.exe; fi
