#!/usr/bin/env bash
# Installs the Debian packages the program needs where they are missing, builds, and runs the tests.
set -eu
cd "$(dirname "$0")"
packages="mono-devel libmono-system-windows-forms4.0-cil libmono-system-web-extensions4.0-cil xvfb libhtmlcleaner-java"
if ! dpkg -s $packages > /dev/null 2>&1; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y $packages
fi
if [ -n "${DISPLAY:-}" ]; then
    dotnet test tests/ZenmeRel.Tests
else
    xvfb-run -a dotnet test tests/ZenmeRel.Tests
fi
