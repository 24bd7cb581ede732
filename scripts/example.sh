#!/usr/bin/env bash
# Builds the example program and starts it under Xvfb: it opens the period dialog and prints
# the period entered, or "canceled".
set -e
cd "$(dirname "$0")/.."
. scripts/setup.sh
dotnet build example/Example.vbproj -nologo -v q
xvfb-run -a mono example/bin/Debug/net48/Example.exe
