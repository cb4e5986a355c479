#!/usr/bin/env bash
# Starts the database side and then the add-in through its example host (stubs/ExcelHost).
# Under Xvfb: xvfb-run -a -s "-noreset -screen 0 1280x1024x24" bash scripts/start.sh
set -uo pipefail
cd "$(dirname "$0")/.." && mkdir -p run
dotnet build stubs/ExcelHost/ExcelHost.vbproj -v q -nologo || exit 1
bash db/dbside.sh start || exit 1
LANG=en_GB.UTF-8 MONO_IOMAP=all mono stubs/ExcelHost/bin/Debug/net48/ExcelHost.exe
