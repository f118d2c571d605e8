#!/usr/bin/env bash
# Builds the program and its tests, then runs every test under Mono and Xvfb.
# The runner is started from the test output folder, so the program's App_Directory is that folder.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
dotnet build "$here/SetupTool4.Tests.vbproj" -nologo -v q -clp:ErrorsOnly
out="$here/bin/Debug/net48"
runner=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48" -maxdepth 0)
cp -f "$runner"/* "$out/"
cd "$out"
rm -rf registry && mkdir registry
log=$(mktemp)
set +e
MONO_REGISTRY_PATH="$out/registry" SystemDrive=/ MONO_IOMAP=all timeout 1800 xvfb-run -a -s "-screen 0 1280x1024x24" \
  mono xunit.console.exe SetupTool4.Tests.dll -parallel none -noshadow "$@" 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
set -e
# The program may end the process itself (Environment.Exit); without the runner's summary the run failed.
summary=$(grep -oE "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" "$log" | tail -n 1)
rm -f "$log"
if [ -z "$summary" ]; then
  echo "the test run ended before the runner's summary"
  exit 1
fi
read -r total errors failed skipped <<<"$(echo "$summary" | grep -oE "[0-9]+" | tr '\n' ' ')"
echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed, $skipped skipped"
exit "$rc"
