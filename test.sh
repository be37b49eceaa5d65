#!/usr/bin/env bash
# Builds the solution and runs the NUnit tests under Mono (windows under Xvfb). The tests start the
# SQL Server stand-in themselves (port 14330 of stubs/CYMENEX.Config), on a fresh sample database
# where they need one, and stop it at the end.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build TelneTra.sln -c Release -nologo -v q
export MONO_IOMAP=all
xvfb-run -a -s "-screen 0 1280x900x24" mono "$HOME/.nuget/packages/nunit.consolerunner/3.22.0/tools/nunit3-console.exe" \
  tests/bin/Release/net48/TelneTra.Tests.dll --inprocess --noresult
