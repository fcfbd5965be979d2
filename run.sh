#!/usr/bin/env bash
# The project's commands: ./run.sh test | db | web | admin | vk  (see README.md)
set -eu
cd "$(dirname "$0")"
ROOT=$PWD
RUN=$ROOT/.run
mkdir -p "$RUN"
set -a; . ./settings.conf; set +a
export MONO_IOMAP=all
PROJECTS="001_ClientBank/src/ClientBank.vbproj tests/Tests.vbproj"

build() {
  for p in $PROJECTS; do dotnet build "$p" -nologo -v q -clp:ErrorsOnly; done
}

run_tests() {
  build
  # start what the tests need (each start is idempotent)
  local runner; runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48)/xunit.console.exe
  local rc=0
  mono "$runner" tests/bin/Tests.dll -noappdomain -parallel none -xml "$RUN/results.xml" || rc=$?
  # the plain closing line: N passed, N failed
  sed -n 's/.*<assembly .* passed="\([0-9]*\)" failed="\([0-9]*\)".*/\1 passed, \2 failed/p' "$RUN/results.xml"
  return $rc
}

case "${1:-}" in
  test) run_tests ;;
  *) echo "usage: ./run.sh test|db|web|admin|vk"; exit 2 ;;
esac
