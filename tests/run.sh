#!/bin/sh
# The test command: installs what is missing, builds, and runs the tests in an Xvfb display of their own.
# An argument, if given, is a regular expression that picks tests by full name.
set -e
cd "$(dirname "$0")/.."
need=""
for p in mono-complete xvfb xauth fonts-droid-fallback fonts-dejavu-core; do
    dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
    apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y $need
fi
dotnet build tests/ElvoVel.Tests/ElvoVel.Tests.vbproj
export HOME="$(mktemp -d)" MONO_IOMAP=all PATH="$PWD/stubs:$PATH"
cd tests/ElvoVel.Tests/bin/Debug/net48
display=99
while [ -e /tmp/.X$display-lock ]; do display=$((display + 1)); done
Xvfb :$display -screen 0 1280x1024x24 -nolisten tcp >/dev/null 2>&1 &
xvfb=$!
trap 'kill $xvfb' EXIT
for i in $(seq 100); do [ -e /tmp/.X11-unix/X$display ] && break; sleep 0.1; done
DISPLAY=:$display timeout 1800 mono ElvoVel.Tests.exe "$@"
