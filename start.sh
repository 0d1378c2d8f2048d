#!/usr/bin/env bash
# Builds and starts the program (IPSupport.exe under Mono) with MariaDB (services.sh) started.
# Without a display of its own it runs on a virtual one (xvfb-run).
set -euo pipefail
cd "$(dirname "$0")"
source ./services.sh
dotnet build 003_IPSupport/src/IPSupport.vbproj -nologo -v q
if [ -n "${DISPLAY:-}" ]; then mono 003_IPSupport/src/bin/Debug/IPSupport.exe
else xvfb-run -a mono 003_IPSupport/src/bin/Debug/IPSupport.exe; fi
