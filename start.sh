#!/bin/bash
# Builds and starts BeltaNia with the recharge stand-in (stubs/recharge) running; opens an X
# display (Xvfb :99) where none is set.
set -e
cd "$(dirname "$0")"
dotnet build 001_BeltaNia/src -c Release
if [ -z "$DISPLAY" ]; then
  Xvfb :99 -screen 0 1024x768x24 >/dev/null 2>&1 & XVFB=$!
  export DISPLAY=:99
fi
python3 stubs/recharge/recharge_server.py & STUB=$!
trap 'kill $STUB $XVFB 2>/dev/null' EXIT
until (echo > /dev/tcp/127.0.0.1/8085) 2>/dev/null; do sleep 0.2; done
mono 001_BeltaNia/src/bin/Release/net48/BeltaNia.exe
