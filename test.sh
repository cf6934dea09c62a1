#!/usr/bin/env bash
# Builds both parts and runs their tests with Mono's net48 runtime. The client's tests open its
# windows, so they need an X display: run this under xvfb-run, or on a desktop.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build Botifarra.slnx -nologo -v quiet
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
xunit="${packages%/}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
log=$(mktemp)
status=0
mono "$xunit" Joc/tests/bin/Debug/net48/JocTests.dll | tee "$log" || status=1
(cd Client/tests/bin/Debug/net48 && mono "$xunit" ClientTests.dll -noappdomain) | tee -a "$log" || status=1
awk -F'[:,] *' '/Total: /{t+=$2; f+=$4+$6; s+=$8} END {print "Tests: " t-f-s " passed, " f " failed, " s " skipped"}' "$log"
exit $status
