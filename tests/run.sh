#!/usr/bin/env bash
# Builds the program and its tests, then runs every test under Mono and Xvfb.
# The runner is started from the test output folder, so the program's App_Directory is that folder.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
dotnet build "$here/SetupTool4.Tests.vbproj" -nologo -v q
out="$here/bin/Debug/net48"
runner=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48" -maxdepth 0)
cp -f "$runner"/* "$out/"
cd "$out"
SystemDrive=/ MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" \
  mono xunit.console.exe SetupTool4.Tests.dll -parallel none -noshadow "$@"
