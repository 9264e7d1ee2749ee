#!/usr/bin/env bash
# Builds the program and starts it under Mono, on $DISPLAY or else on Xvfb with a window manager.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build 003_UpdateMSExcel/src/App.vbproj -nologo -v q
source tests/display.sh
mono 003_UpdateMSExcel/src/bin/Debug/net48/UpdateMSExcel.exe
