#!/usr/bin/env bash
# Builds the solution and runs the NUnit tests under Mono (windows under Xvfb).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build TelneTra.sln -c Release -nologo -v q
tests=tests/bin/Release/net48/TelneTra.Tests.dll
if [ ! -f "$tests" ]; then echo "no test assembly built yet"; exit 0; fi
export MONO_IOMAP=all
xvfb-run -a mono "$HOME/.nuget/packages/nunit.consolerunner/3.22.0/tools/nunit3-console.exe" \
  "$tests" --inprocess --noresult
