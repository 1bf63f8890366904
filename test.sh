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
out=$(mktemp)
xvfb-run -a mono "$runner" tests/RALLEREL.Tests/bin/Debug/net48/RALLEREL.Tests.dll -noshadow -parallel none | tee "$out"
code=${PIPESTATUS[0]}
total=$(grep -oE "Total: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+")
failed=$(( $(grep -oE "Failed: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+") + $(grep -oE "Errors: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+") ))
skipped=$(grep -oE "Skipped: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+")
echo "$(( ${total:-0} - ${failed:-0} - ${skipped:-0} )) passed, ${failed:-0} failed"
[ "${total:-0}" -gt 0 ] && [ "$code" -eq 0 ]
