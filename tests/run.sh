#!/bin/bash
# Builds all three parts and the stand-ins, starts Xvfb and the SQL Server stand-in, runs the
# tests under Mono in a fresh working folder, prints "N passed, N failed" and stops what it started.
set -u
repo=$(cd "$(dirname "$0")/.." && pwd)
cd "$repo"
dotnet build stubs/sqlserver/sqlserver.vbproj -nologo -v q || exit 1
dotnet build tests/tests.vbproj -nologo -v q || exit 1

# The port must be the one in tests/app.config; the evaluation record starts fresh in $work.
port=${SQLPORT:-14330}
display=${TEST_DISPLAY:-97}
work=$(mktemp -d)
export XDG_CONFIG_HOME="$work/config"
Xvfb :$display -screen 0 1280x1024x24 >/dev/null 2>&1 &
xvfb=$!
disown
dotnet stubs/sqlserver/bin/Debug/net10.0/sqlserver.dll $port "$work/valmerex.db" 003_valmerex/src/valmerex_schema.sql >"$work/sqlserver.log" 2>&1 &
sql=$!
disown
for i in $(seq 1 50); do (echo >/dev/tcp/127.0.0.1/$port) 2>/dev/null && [ -e /tmp/.X11-unix/X$display ] && break; sleep 0.2; done

runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net4*/ | tail -1)
cd "$work"
DISPLAY=:$display MONO_IOMAP=all mono "$runner/xunit.console.exe" "$repo/tests/bin/Debug/net48/tests.dll" -parallel none -noshadow "$@" | tee "$work/xunit.log"
rc=${PIPESTATUS[0]}

kill "$sql" "$xvfb" 2>/dev/null
summary=$(grep -E "Total: [0-9]+" "$work/xunit.log" | tail -1)
total=$(echo "$summary" | sed -E 's/.*Total: ([0-9]+).*/\1/')
failed=$(echo "$summary" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
errors=$(echo "$summary" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
skipped=$(echo "$summary" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
echo "$(( ${total:-0} - ${failed:-0} - ${skipped:-0} )) passed, $(( ${failed:-0} + ${errors:-0} )) failed"
[ "$rc" = 0 ] && [ "${failed:-1}" = 0 ] && [ "${errors:-1}" = 0 ]
