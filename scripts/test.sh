#!/usr/bin/env bash
# Builds everything, starts the database side, runs the tests under Mono and Xvfb, stops the database side.
set -uo pipefail
cd "$(dirname "$0")/.." && mkdir -p run
dotnet build FenbeNixHospitality.slnx -v q -nologo || exit 1
[ -f db/dbside.sh ] && { bash db/dbside.sh start || exit 1; }
export HOME=$(mktemp -d) MONO_IOMAP=all LANG=en_GB.UTF-8
xvfb-run -a -s "-noreset -screen 0 1280x1024x24" timeout 1500 \
  dotnet test tests/FenbeNixHospitality.Tests.vbproj --no-build --logger "console;verbosity=normal" 2>&1 | tee run/test.log
rc=${PIPESTATUS[0]}
[ -f db/dbside.sh ] && bash db/dbside.sh stop
echo "$(grep -cE '^\s+Passed ' run/test.log) passed, $(grep -cE '^\s+Failed ' run/test.log) failed"
exit $rc
