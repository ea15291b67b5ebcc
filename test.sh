#!/usr/bin/env bash
# Builds every part in Evraro.sln and runs all the tests under Mono, in a virtual X display.
# Usage: bash test.sh [extra dotnet test arguments]
set -euo pipefail
cd "$(dirname "$0")"
export LANG=en_GB.UTF-8 MONO_IOMAP=all
dotnet build Evraro.sln -nologo -v:q
xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test Evraro.sln --no-build -nologo "$@"
