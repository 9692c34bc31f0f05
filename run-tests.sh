#!/usr/bin/env bash
# Builds the whole solution and runs every test assembly under Mono with xunit's console runner.
set -eo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build EclipseBrowser.sln -c Release -nologo -v q -clp:ErrorsOnly
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
# The tests save the Browser's settings under the home folder: give them a fresh one
HOME=$(mktemp -d) mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/*/bin/Release/net48/*Tests.dll -noshadow
