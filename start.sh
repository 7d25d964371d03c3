#!/usr/bin/env bash
# Starts the stand-in blog host on 127.0.0.1 (port $1, default 8080), then the program from its
# output folder, since htmlcleaner's path is relative to the working directory.
set -eu
cd "$(dirname "$0")"
port="${1:-8080}"
dotnet build stubs/BlogHost
dotnet build src
mono stubs/BlogHost/bin/Debug/net48/BlogHost.exe "$port" &
trap 'kill $!' EXIT
cd src/bin/Debug/net48
mono ZenmeRel.exe
