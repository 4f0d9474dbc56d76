#!/usr/bin/env bash
# Builds the program, the stand-ins and the tests, then runs the tests under Mono on their own
# Xvfb screen; the last line is "N passed, N failed". The fixtures run in three groups, each
# against a freshly started program: under Mono every closed window stays in the X11 driver's
# table, and one program taking all the menu tests would reach its own memory guard.
set -u
cd "$(dirname "$0")/.."
dotnet build tests/Tests.vbproj -nologo -v q -clp:ErrorsOnly || exit 1
out=tests/bin/Debug/net48
console=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/nunit.consolerunner/3.16.3/tools/nunit3-console.exe
menus="class == Tests.MenuTests || class == Tests.ActivationTests"
pages="class == Tests.ElementsTests || class == Tests.MathsTests || class == Tests.TemperatureTests || class == Tests.ShuntTests"
passed=0 failed=0
: > tests/bin/console.log
for group in "$menus" "$pages" "!($menus || $pages)"; do
  where="$group"
  [ $# -gt 0 ] && where="($group) && ($*)"
  MONO_IOMAP=all LD_PRELOAD="$PWD/$out/ptyioctl.so" xvfb-run -a -s "-screen 0 1280x1024x24" \
    mono "$console" "$out/Tests.dll" --inprocess --noheader --work="$PWD/tests/bin" --where "$where" > tests/bin/group.log
  cat tests/bin/group.log >> tests/bin/console.log
  summary=$(grep -m1 "Test Count:" tests/bin/group.log)
  [ -z "$summary" ] && { grep -q "No tests found\|Test Count: 0" tests/bin/group.log || failed=$((failed + 1)); continue; }
  passed=$((passed + $(sed -n 's/.*Passed: \([0-9]*\).*/\1/p' <<<"$summary")))
  failed=$((failed + $(sed -n 's/.*Failed: \([0-9]*\).*/\1/p' <<<"$summary")))
done
grep -A200 "^Errors, Failures" tests/bin/console.log | grep -B1 -A6 "^[0-9]*) " | head -80
echo "$passed passed, $failed failed"
[ "$failed" = 0 ] && [ "$passed" -gt 0 ]
