#!/bin/sh
# The test command: installs what is missing, builds, and runs the tests under Xvfb.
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
xvfb-run -a mono ElvoVel.Tests.exe "$@"
