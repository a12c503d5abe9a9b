#!/usr/bin/env bash
# Runs the tests: starts the site and the SQL Server stand-in (scripts/start.sh), runs
# `dotnet test tests/DRAVANIX.Tests.vbproj` (extra arguments go to it, e.g. --filter), stops them.
set -uo pipefail
ROOT="$(cd "$(dirname "$0")/.." && pwd)"
export MONO_IOMAP=all
trap '"$ROOT/scripts/stop.sh"' EXIT
"$ROOT/scripts/start.sh" || exit 1
dotnet test "$ROOT/tests/DRAVANIX.Tests.vbproj" "$@"
