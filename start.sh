#!/bin/bash
# Builds and starts BeltaNia with the recharge stand-in (stubs/recharge) running; opens an X
# display (Xvfb :99) where none is set.
set -e
cd "$(dirname "$0")"
dotnet build 001_BeltaNia/src -c Release
bash stubs/recharge/with-server.sh mono 001_BeltaNia/src/bin/Release/net48/BeltaNia.exe
