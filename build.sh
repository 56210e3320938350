#!/usr/bin/env bash
# Builds the three programs, their stand-ins and their tests, then runs every test under Mono.
# Needs a display (xvfb-run -a where there is none). Ends with the line "N passed, N failed".
set -u
cd "$(dirname "$0")"
export LANG=it_IT.UTF-8 MONO_IOMAP=all
dotnet build Concessionari.sln -nologo -v q -clp:ErrorsOnly || exit 1
runner="$(dotnet nuget locals global-packages --list | sed 's/^[^:]*: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
passed=0
failed=0
for tests in bin/*.Tests/*.Tests.dll; do
  xml="${tests%.dll}.xml"
  rm -f "$xml"
  (cd "$(dirname "$tests")" && mono "$runner" "$(basename "$tests")" -parallel none -noshadow -xml "$(basename "$xml")")
  if [ -f "$xml" ]; then
    passed=$((passed + $(grep -o 'passed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9)))
    failed=$((failed + $(grep -o 'failed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9) + $(grep -o 'errors="[0-9]*"' "$xml" | head -1 | tr -dc 0-9)))
  else
    failed=$((failed + 1))
  fi
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
