#!/usr/bin/env bash
# Builds RALLEREL, sets up its data in run/ (once; remove run/ for fresh data), starts the stub
# server and starts the program under Mono (inside Xvfb when there is no display).
set -e
cd "$(dirname "$0")"
dotnet build RALLEREL.sln -nologo -v q
prog=src/bin/Debug/net48
if [ ! -f run/RALLEREL/DATA/Register.mdb ]; then
  mkdir -p run
  mono src/Data/SetupData/bin/Debug/net48/SetupData.exe "$prog" run
fi
# The internet check and the SMS providers are reached by name: point those names at the stub server.
for h in www.google.com user.gjsms.net www.full2ads.com alerts.gjinfotech.net lm5.gjinfotech.net lm6.gjinfotech.net; do
  grep -q "[[:space:]]$h\$" /etc/hosts 2>/dev/null || echo "127.0.0.1 $h" >> /etc/hosts 2>/dev/null || true
done
mono stubs/WebServer/bin/Debug/net48/WebServer.exe 8765 run/webstore &
server=$!
trap 'kill $server 2>/dev/null' EXIT
export AWS_ENDPOINT_URL_S3=http://127.0.0.1:8765 MONO_IOMAP=all
cd run
if [ -n "${DISPLAY:-}" ]; then mono "../$prog/RALLEREL.exe" "$@"; else xvfb-run -a mono "../$prog/RALLEREL.exe" "$@"; fi
