#!/bin/sh
# Builds the program and its tests, then runs the tests under Mono in Xvfb with a window manager
# (Mono raises a form's Activated, which starts the program's start-up step, only through one).
set -e
cd "$(dirname "$0")/.."
dotnet build tests/MILATIX.Tests.vbproj -nologo -v q
XUNIT="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
OUT=$(mktemp)
set +e
MONO_IOMAP=all xvfb-run -a sh -c "openbox >/dev/null 2>&1 & sleep 2; mono '$XUNIT' tests/bin/Debug/net48/MILATIX.Tests.dll -noshadow" > "$OUT" 2>&1
RC=$?
cat "$OUT"
# the runner's summary as a plain closing line
awk '/Total:/ { gsub(",", ""); for (i = 1; i < NF; i++) v[$i] = $(i + 1) }
     END { print v["Total:"] - v["Failed:"] - v["Errors:"] - v["Skipped:"] " passed, " v["Failed:"] + v["Errors:"] " failed" }' "$OUT"
rm -f "$OUT"
exit $RC
