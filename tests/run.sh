#!/bin/sh
# Builds the program and its tests, then runs the tests under Mono in Xvfb with a window manager
# (Mono raises a form's Activated, which starts the program's start-up step, only through one).
set -e
cd "$(dirname "$0")/.."
dotnet build tests/MILATIX.Tests.vbproj -nologo -v q
XUNIT="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
MONO_IOMAP=all xvfb-run -a sh -c "openbox >/dev/null 2>&1 & sleep 1; mono '$XUNIT' tests/bin/Debug/net48/MILATIX.Tests.dll -noshadow"
