#!/bin/sh
# The same set-up as ./start.sh on fresh data, then the tests (tests/, VB xunit under Mono).
set -e
cd "$(dirname "$0")"
./start.sh
MONO_IOMAP=all dotnet test tests/Tests.vbproj
