#!/usr/bin/env bash
# Builds every part of All.sln and runs every test assembly (tests/*/bin/Debug/*Tests.dll) under Mono,
# inside Xvfb because some tests open forms. Installs Mono and Xvfb from Debian's packages when missing.
# Ends with one line, "N passed, N failed", and exits non-zero on any failure.
set -u
cd "$(dirname "$0")"

packages="mono-runtime ca-certificates-mono libmono-cil-dev libgdiplus libsqlite3-0 xvfb xauth"
missing=""
for p in $packages; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
if [ -n "$missing" ]; then
  sudo=""; [ "$(id -u)" = 0 ] || sudo=sudo
  $sudo apt-get update -q >/dev/null && DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y -q --no-install-recommends $missing >/dev/null \
    || { echo "could not install:$missing"; echo "0 passed, 1 failed"; exit 1; }
fi

if ! dotnet build All.sln -nologo -v q -clp:ErrorsOnly; then
  echo "build failed"; echo "0 passed, 1 failed"; exit 1
fi

export MONO_IOMAP=all
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe"
log=$(mktemp)
# NUnit's agent sometimes stays alive after the run (a test domain that does not unload): the summary is
# printed by then, so the runner is stopped after 15 minutes at most.
timeout -k 10 900 xvfb-run -a mono "$runner" tests/*/bin/Debug/*Tests.dll --noresult 2>&1 | tee "$log"
counts=$(grep -E '^\s*Test Count:' "$log" | tail -1)
passed=$(echo "$counts" | sed -n 's/.*Passed: \([0-9]*\).*/\1/p')
failed=$(echo "$counts" | sed -n 's/.*Failed: \([0-9]*\).*/\1/p')
overall=$(grep -E '^\s*Overall result:' "$log" | tail -1)
rm -f "$log"
if [ -z "$passed" ] || [ "$passed" = 0 ]; then echo "the test runner did not finish or found no tests"; echo "${passed:-0} passed, 1 failed"; exit 1; fi
# A test assembly that could not be loaded fails the run without failing a test.
case "$overall" in *Failed*) [ "$failed" != 0 ] || { echo "$overall"; failed=1; } ;; esac
echo "$passed passed, $failed failed"
[ "$failed" = 0 ]
