#!/usr/bin/env bash
# Builds the program and its tests and runs them all: the local POP3 server is started first, and
# the tests run under Xvfb with a home folder of their own, so that their registry values and
# databases leave the user's alone.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/BitDelete4.Tests -nologo -v q
tests/pop3/start.sh
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
test_home=$(mktemp -d)
set +e
HOME=$test_home MONO_IOMAP=all xvfb-run -a -s "-screen 0 1300x800x24" \
  mono "$runner" tests/BitDelete4.Tests/bin/Debug/net48/BitDelete4.Tests.dll | tee "$test_home/out.txt"
status=${PIPESTATUS[0]}
set -e
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$test_home/out.txt" |
  while read -r total errors failed skipped; do echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed"; done
exit "$status"
