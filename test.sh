#!/usr/bin/env bash
# Builds everything and runs the tests under Mono (the README's test command).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build vmsAddins.slnx -nologo -v q
export MONO_IOMAP=all
out=$(mktemp)
set +e
xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/bin/Debug/net48/tests.dll 2>&1 | tee "$out"
rc=${PIPESTATUS[0]}
set -e
# the plain closing line: N passed, N failed
awk '/Total: [0-9]+, Errors:/ {gsub(",","");t=$3;e=$5;f=$7;s=$9} END {if (t!="") print (t-e-f-s) " passed, " (f+e) " failed, " s " skipped"}' "$out"
exit $rc
