#!/usr/bin/env bash
# Builds the solution and runs the NUnit tests under Mono (windows under Xvfb), with the SQL Server
# stand-in serving a fresh sample database on port 14330 (the port of stubs/CYMENEX.Config).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build TelneTra.sln -c Release -nologo -v q
tests=tests/bin/Release/net48/TelneTra.Tests.dll
if [ ! -f "$tests" ]; then echo "no test assembly built yet"; exit 0; fi
db=$(mktemp -d)
mono stubs/SqlServerStandIn/bin/Release/net48/SqlServerStandIn.exe 14330 "$db" --fresh >"$db/standin.log" 2>&1 &
standin=$!
trap 'kill $standin 2>/dev/null; rm -rf "$db"' EXIT
for i in $(seq 150); do
  kill -0 $standin 2>/dev/null || { cat "$db/standin.log" >&2; echo "the SQL Server stand-in did not start" >&2; exit 1; }
  (exec 3<>/dev/tcp/127.0.0.1/14330) 2>/dev/null && break
  sleep 0.2
done
export MONO_IOMAP=all
xvfb-run -a mono "$HOME/.nuget/packages/nunit.consolerunner/3.22.0/tools/nunit3-console.exe" \
  "$tests" --inprocess --noresult
