#!/usr/bin/env bash
# Builds GnrIfo, its stand-ins and the tests, then runs the tests with Mono on a virtual display
# with a window manager (minimizing to the tray needs one), in a home of their own.
set -e
cd "$(dirname "$0")/.."
dotnet build tests/GnrIfo.Tests.vbproj -c Release -nologo -v q
XUNIT="$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
cd tests/bin/Release/net48
xvfb-run -a -s "-screen 0 1280x1024x24" bash -c '
  openbox >/dev/null 2>&1 & sleep 1
  HOME=$(mktemp -d) MONO_IOMAP=all mono "$1" GnrIfo.Tests.dll -parallel none -noshadow; R=$?
  kill %1; exit $R' _ "$XUNIT"
