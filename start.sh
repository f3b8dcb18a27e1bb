#!/bin/bash
# Starts AuditViewer with its stand-ins: the printer, and the SQL Server stand-in serving
# stubs/SqlServerStandIn/data on port 1433. Build first (see README).
cd "$(dirname "$0")"
source ./env.sh
stubs/printer.sh
mono stubs/SqlServerStandIn/bin/Debug/SqlServerStandIn.exe 1433 stubs/SqlServerStandIn/data &
server=$!
trap 'kill $server' EXIT
mono src/bin/Debug/AuditViewer.exe
