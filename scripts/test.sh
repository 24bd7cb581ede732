#!/usr/bin/env bash
# Installs what is needed, builds GUI and its tests, and runs the tests under Mono in Xvfb.
set -e
cd "$(dirname "$0")/.."
. scripts/setup.sh
dotnet build tests/Tests.vbproj -nologo -v q
xvfb-run -a mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe \
  tests/bin/Debug/net48/Tests.dll -parallel none -noshadow "$@"
