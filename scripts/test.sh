#!/usr/bin/env bash
# Builds the solution, starts what the tests need (scripts/start.sh: PostgreSQL, the mail stand-in,
# the site) and runs the tests.
set -euo pipefail
cd "$(dirname "$0")/.."
bash scripts/start.sh
dotnet test tests/TIMSSSSO.Tests/TIMSSSSO.Tests.vbproj -nologo
