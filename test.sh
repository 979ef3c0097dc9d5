#!/usr/bin/env bash
# Builds every project and runs every test, serially, under Xvfb (see README).
set -e
cd "$(dirname "$0")"
dotnet build All.sln -nologo -v q
mkdir -p TestResults
export MONO_IOMAP=all
xvfb-run -a -s "-screen 0 1280x1024x24" mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
   $(ls 001_DorteRixControlsBars/Tests/bin/Debug/net48/DorteRix.Controls.Bars.Tests.dll 002_SolsaDex/Tests/bin/Debug/net48/SolsaDex.Tests.dll 2>/dev/null) \
   -parallel none -xml TestResults/xunit.xml
