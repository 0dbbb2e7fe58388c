#!/usr/bin/env bash
# Builds every part that is in the build, starts the stand-ins the tests need, runs the tests under Mono, stops what it started.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
# Mono's VBCodeProvider runs `vbnc` from PATH: stubs/vbnc hands the compile to the SDK's Roslyn VB compiler.
export PATH="$PWD/stubs/vbnc:$PATH"
dotnet build Suite.slnx -v q -nologo || exit 1
work=$(mktemp -d)
pids=()
stop() { for p in "${pids[@]}"; do kill "$p" 2>/dev/null; done; wait 2>/dev/null; rm -rf "$work"; }
trap stop EXIT
if ! (exec 3<>/dev/tcp/127.0.0.1/6379) 2>/dev/null; then
  redis-server --bind 127.0.0.1 --port 6379 --save "" --appendonly no >"$work/redis.log" 2>&1 &
  pids+=($!)
fi
dotnet stubs/SqlServer/bin/Debug/SqlServer.dll --port 14330 --schema db >"$work/sqlserver.log" 2>&1 &
pids+=($!)
for i in $(seq 1 120); do grep -q "listening on" "$work/sqlserver.log" && break; sleep 0.5; done
grep -q "listening on" "$work/sqlserver.log" || { cat "$work/sqlserver.log"; exit 1; }
# The web application on the same stand-in, for the tests that go through the running site.
WEB_PORT=18090 ./run-web.sh >"$work/web.log" 2>&1 &
pids+=($!)
for i in $(seq 1 120); do grep -q "Web application:" "$work/web.log" && break; sleep 0.5; done
grep -q "Web application:" "$work/web.log" || cat "$work/web.log"
export WEB_URL=http://127.0.0.1:18090
# The runner is run from the tests' folder without app domains, so that ApplicationBase (where DB.Config is read) is that folder.
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/* tests/bin/Debug/
# The Windows Forms tests need a display: Xvfb where none is set.
x=(); [ -n "${DISPLAY:-}" ] || x=(xvfb-run -a)
(cd tests/bin/Debug && "${x[@]}" mono xunit.console.exe Tests.dll -appdomains denied -parallel none) | tee "$work/tests.log"
rc=${PIPESTATUS[0]}
total=$(grep -oE "Total: [0-9]+" "$work/tests.log" | tail -1 | grep -oE "[0-9]+")
failed=$(grep -oE "Failed: [0-9]+" "$work/tests.log" | tail -1 | grep -oE "[0-9]+")
errors=$(grep -oE "Errors: [0-9]+" "$work/tests.log" | tail -1 | grep -oE "[0-9]+")
skipped=$(grep -oE "Skipped: [0-9]+" "$work/tests.log" | tail -1 | grep -oE "[0-9]+")
failed=$(( ${failed:-0} + ${errors:-0} ))
echo "$(( ${total:-0} - failed - ${skipped:-0} )) passed, $failed failed, ${skipped:-0} skipped"
[ "${total:-0}" -gt 0 ] || rc=1
exit $rc
