#!/usr/bin/env bash
# Builds the program, its stand-ins and its tests, then runs the tests under Mono with Xvfb,
# starting from empty settings (a HOME of their own).
set -e
cd "$(dirname "$0")"
dotnet build -c Release -nologo -v q -clp:ErrorsOnly
runner=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48" -name xunit.console.exe)
HOME=$(mktemp -d) MONO_IOMAP=all timeout 900 xvfb-run -a mono "$runner" bin/Release/net48/PATManager.Tests.dll -parallel none "$@"
