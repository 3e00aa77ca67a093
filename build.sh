#!/usr/bin/env bash
# ./build.sh        builds the solution
# ./build.sh test   builds and runs every test under Mono, then checks the size limits (what CI runs)
set -e
cd "$(dirname "$0")"
if [ "${1:-}" = "test" ]; then exec bash .ci/run; fi
dotnet build Enterprise.sln
