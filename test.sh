#!/usr/bin/env bash
# Builds every part in Evraro.sln, starts the SQL Server stand-in (stubs/SqlServer) on 127.0.0.1 with the
# databases of database/, and runs all the tests under Mono in a virtual X display.
# Usage: bash test.sh [extra dotnet test arguments]
set -euo pipefail
cd "$(dirname "$0")"
export LANG=en_GB.UTF-8 MONO_IOMAP=all EVRARO_SQL_PORT=${EVRARO_SQL_PORT:-14330}
dotnet build Evraro.sln -nologo -v:q
log=$(mktemp)
dotnet stubs/SqlServer/bin/Debug/SqlServer.dll "$EVRARO_SQL_PORT" database > "$log" 2>&1 & sql_pid=$!
trap 'kill $sql_pid 2>/dev/null; rm -f "$log"' EXIT
for i in $(seq 150); do
  grep -q "listening on" "$log" && break
  kill -0 $sql_pid 2>/dev/null || { cat "$log"; exit 1; }
  sleep 0.2
done
xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test Evraro.sln --no-build -nologo "$@"
