#!/usr/bin/env bash
# Installs what this machine lacks, builds, starts the stand-in for opensea.io and its wallet
# (stubs/OpenseaStandIn) and, where there is no display, Xvfb; then, as the ordinary user
# "opensea" (Chromium runs with its sandbox only as one), runs the tests ("./run.sh test") or
# the program ("./run.sh"). Run it as root; it ends what it started by process id.
set -euo pipefail
cd "$(dirname "$0")"
user=opensea
port=18443
log=/tmp/opensea-stand-in.log
if ! command -v mono Xvfb chromium chromedriver >/dev/null 2>&1 || ! dpkg -s libmono-system-windows-forms4.0-cil >/dev/null 2>&1; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-devel libmono-system-windows-forms4.0-cil xvfb chromium chromium-driver >/dev/null
fi
id "$user" >/dev/null 2>&1 || useradd -m "$user"
dotnet build stubs/OpenseaStandIn -v q -nologo
dotnet build tests -v q -nologo
chown -R "$user" src/bin tests/bin
# The user must reach the build folders through the folders above them.
d=$PWD; until runuser -u "$user" -- test -x "$PWD" || [ "$d" = / ]; do chmod o+x "$d"; d=$(dirname "$d"); done

mkdir -p /etc/chromium/policies/managed
policy=/etc/chromium/policies/managed/opensea-stand-in.json
rm -f "$policy"
dotnet stubs/OpenseaStandIn/bin/Debug/net10.0/OpenseaStandIn.dll "$port" YOUR_WALLET_PASSWORD "$policy" >"$log" 2>&1 &
stand_in=$!
xvfb=
if [ -z "${DISPLAY:-}" ]; then
  rm -f /tmp/opensea-display
  Xvfb -displayfd 3 -screen 0 1280x1024x24 3>/tmp/opensea-display 2>/dev/null &
  xvfb=$!
fi
trap 'kill -KILL $stand_in; kill $xvfb 2>/dev/null' EXIT
for _ in $(seq 100); do [ -s "$policy" ] && { [ -z "$xvfb" ] || [ -s /tmp/opensea-display ]; } && break; sleep 0.2; done
[ -z "$xvfb" ] || export DISPLAY=":$(cat /tmp/opensea-display)"

as_user=(runuser -u "$user" -- env DISPLAY="$DISPLAY" MONO_IOMAP=all STANDIN_LOG="$log")
if [ "${1:-}" = test ]; then
  cd tests/bin/Debug/net48
  "${as_user[@]}" mono xunit.console.exe AppAutoUploadOpensea.Tests.dll -noappdomain
else
  cd src/bin/Debug/net48
  "${as_user[@]}" mono AppAutoUploadOpensea.exe
fi
