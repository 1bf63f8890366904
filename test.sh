#!/usr/bin/env bash
# Restores, builds and runs the tests (xunit under mono and Xvfb); prints "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
dotnet build RALLEREL.sln -nologo -v q || exit 1
grep -q "www.google.com" /etc/hosts 2>/dev/null || echo "127.0.0.1 www.google.com" >> /etc/hosts 2>/dev/null
# The SMS providers' fixed addresses reach the stub server the tests start (stubs/WebServer) the same way.
for h in user.gjsms.net www.full2ads.com alerts.gjinfotech.net lm5.gjinfotech.net lm6.gjinfotech.net; do grep -q "[[:space:]]$h\$" /etc/hosts 2>/dev/null || echo "127.0.0.1 $h" >> /etc/hosts 2>/dev/null; done
export MONO_IOMAP=all
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
# Each test class runs in a process of its own, so no class sees the screens, globals or timers
# another class left behind.
passed=0; failed=0; code=0
for cls in $(grep -l "<Fact" tests/RALLEREL.Tests/*.vb | xargs grep -ohE "^Public Class [A-Za-z0-9_]+" | awk '{print $3}' | sort -u); do
  out=$(mktemp)
  xvfb-run -a mono "$runner" tests/RALLEREL.Tests/bin/Debug/net48/RALLEREL.Tests.dll -noshadow -parallel none -class "RALLEREL.Tests.$cls" > "$out" 2>&1
  rc=$?
  grep -vE "^\s+at |^X11 Error|^  (Error|Request|Resource ID|Serial|Hwnd|Control):" "$out" | grep -E "\[FAIL\]|^      |Total:" 
  total=$(grep -oE "Total: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+")
  f=$(( $(grep -oE "Failed: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+" || echo 0) + $(grep -oE "Errors: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+" || echo 0) ))
  sk=$(grep -oE "Skipped: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+")
  if [ -z "$total" ]; then echo "$cls: the runner stopped without a summary"; f=$((f + 1)); total=0; code=1; fi
  [ "$rc" -ne 0 ] && code=1
  passed=$(( passed + total - f - ${sk:-0} )); failed=$(( failed + f ))
  rm -f "$out"
done
echo "$passed passed, $failed failed"
[ "$passed" -gt 0 ] && [ "$code" -eq 0 ]
