#!/usr/bin/env bash
# Builds the program, the stand-ins and the tests, then runs the tests under Mono on their own
# Xvfb screen; the last line is "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
dotnet build tests/Tests.vbproj -nologo -v q -clp:ErrorsOnly || exit 1
out=tests/bin/Debug/net48
console=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/nunit.consolerunner/3.16.3/tools/nunit3-console.exe
MONO_IOMAP=all LD_PRELOAD="$PWD/$out/ptyioctl.so" xvfb-run -a -s "-screen 0 1280x1024x24" \
  mono "$console" "$out/Tests.dll" --inprocess --noheader --work="$PWD/tests/bin" "$@" | tee tests/bin/console.log
summary=$(grep -m1 "Test Count:" tests/bin/console.log)
passed=$(sed -n 's/.*Passed: \([0-9]*\).*/\1/p' <<<"$summary")
failed=$(sed -n 's/.*Failed: \([0-9]*\).*/\1/p' <<<"$summary")
echo "${passed:-0} passed, ${failed:-1} failed"
[ "${failed:-1}" = 0 ] && [ "${passed:-0}" -gt 0 ]
