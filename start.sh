#!/usr/bin/env bash
# Starts the SQL Server stand-in on a data folder (the first argument, ./data by default), then the
# program beside it. Under Xvfb: xvfb-run -a bash start.sh
set -euo pipefail
cd "$(dirname "$0")"
data=$(realpath -m "${1:-data}")
dotnet build stubs/SqlServer -c Release -nologo -v q
dotnet build src -c Release -nologo -v q
# Windows has this key; Mono's registry gets it here so that "Add In Startup" finds it.
mkdir -p ~/.mono/registry/CurrentUser/software/microsoft/windows/currentversion/run
dotnet stubs/SqlServer/bin/Release/net10.0/SqlServer.dll "$data" &
server=$!
trap 'kill $server' EXIT
for i in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null && break; sleep 0.2; done
MONO_IOMAP=all mono src/bin/Release/net48/SolvaTix.exe
