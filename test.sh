#!/bin/bash
# Builds everything and runs all tests: BeltaNia's against stubs/recharge under an X display,
# XMsgLib's on the Win32 stand-in stubs/win32 (built by XMsgLib.csproj with gcc).
set -e
cd "$(dirname "$0")"
dotnet build 001_BeltaNia/tests -c Release
dotnet build 002_XMsgLibDlgDlgClasses/example -c Release
dotnet build 002_XMsgLibDlgDlgClasses/tests -c Release
RUNNER="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
bash stubs/recharge/with-server.sh mono "$RUNNER" 001_BeltaNia/tests/bin/Release/net48/BeltaNia.Tests.dll \
  002_XMsgLibDlgDlgClasses/tests/bin/Release/net48/XMsgLib.Tests.dll -noshadow
