#!/bin/bash
# Builds the program, its stand-ins and its tests, and runs the tests under a virtual display.
set -euo pipefail
cd "$(dirname "$0")"
source ./env.sh
make -s -C stubs/TextDriver
dotnet build -v q -nologo stubs/SqlServerStandIn
dotnet build -v q -nologo tests/AuditViewer.Tests
stubs/ExcelInterop/register.sh
stubs/printer.sh
HOME=$(mktemp -d) xvfb-run -a -s "-screen 0 1280x1024x24" mono tests/AuditViewer.Tests/bin/Debug/xunit.console.exe \
    tests/AuditViewer.Tests/bin/Debug/AuditViewer.Tests.dll -parallel none -noappdomain "$@"
