#!/bin/sh
# Builds both parts and the stand-ins, then runs all tests under Mono, in an X server of its own.
set -e
cd "$(dirname "$0")"
dotnet build CSBackgroundMaker.slnx
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.22.0/tools/nunit3-console.exe"
xvfb-run -a -s "-screen 0 1920x1200x24" mono "$runner" --inprocess --noresult \
    001_NorbeRel/tests/bin/Debug/net48/NorbeRel.Tests.dll \
    002_ImageOpenResize/tests/bin/Debug/net48/ImageOpenResize.Tests.dll
