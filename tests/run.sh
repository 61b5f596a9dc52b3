#!/usr/bin/env bash
# Builds the program, its wininet stand-in and the tests, then runs the tests one at a time under
# Xvfb beside the map server (stubs/mapserver.sh), with the registry in a temporary folder.
set -eu
cd "$(dirname "$0")/.."
dotnet build tests/WindowsApplication1.Tests
export MONO_REGISTRY_PATH=$(mktemp -d)
bash stubs/mapserver.sh xvfb-run -a mono \
    "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" \
    tests/WindowsApplication1.Tests/bin/Debug/net48/WindowsApplication1.Tests.dll -parallel none -noshadow
