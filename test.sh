#!/usr/bin/env bash
# Builds every part and runs every test: the C# tests against the SQL Server stand-in, which this
# starts and stops, and the Visual Basic tests under Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build Backend.slnx
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
data=$(mktemp -d)
. stubs/sqlserver/start "$data" Scans 001_Ixdavel/sql/Contacts.sql
trap 'kill $SQLSERVER_PIDS' EXIT
mono "$runner" 001_Ixdavel/tests/bin/Debug/net48/Ixdavel.Tests.dll -xml "$data/ixdavel.xml"
xvfb-run -a mono "$runner" 002_ACT7COM/tests/bin/Debug/net48/ACT7COM.Tests.dll -xml "$data/act7com.xml"
grep -ho '<assembly [^>]*' "$data"/*.xml | sed -E 's/.* passed="([0-9]+)" failed="([0-9]+)".*/\1 \2/' |
  awk '{ passed += $1; failed += $2 } END { print passed " passed, " failed " failed" }'
