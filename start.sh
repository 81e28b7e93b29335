#!/usr/bin/env bash
# Starts the program: brings up MariaDB with the App's schema when it isn't, builds, and runs
# App.exe under Mono (under xvfb-run where there is no display). Run as root.
set -e
cd "$(dirname "$0")"
./db-setup.sh
dotnet build 002_App/src/App.vbproj -nologo -v q
export MONO_IOMAP=all
cd 002_App/src/bin/Debug/net48
if [ -n "$DISPLAY" ]; then exec mono App.exe; else exec xvfb-run -a mono App.exe; fi
