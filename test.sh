#!/bin/bash
# Builds everything and runs all tests: BeltaNia's against stubs/recharge under an X display,
# XMsgLib's on the Win32 stand-in stubs/win32 (built by XMsgLib.csproj with gcc).
set -e
cd "$(dirname "$0")"
dotnet build 001_BeltaNia/tests -c Release
dotnet build 002_XMsgLibDlgDlgClasses/example -c Release
dotnet build 002_XMsgLibDlgDlgClasses/tests -c Release
if [ -z "$DISPLAY" ]; then
  Xvfb :97 -screen 0 1024x768x24 >/dev/null 2>&1 & XVFB=$!
  export DISPLAY=:97
fi
python3 stubs/recharge/recharge_server.py & STUB=$!
trap 'kill $STUB $XVFB 2>/dev/null' EXIT
until (echo > /dev/tcp/127.0.0.1/8085) 2>/dev/null; do sleep 0.2; done
RUNNER="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
mono "$RUNNER" 001_BeltaNia/tests/bin/Release/net48/BeltaNia.Tests.dll \
  002_XMsgLibDlgDlgClasses/tests/bin/Release/net48/XMsgLib.Tests.dll -noshadow
