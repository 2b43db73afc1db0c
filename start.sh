#!/bin/bash
# Starts ScanMajetek in a work folder (default ./work) with the SQL Server stand-in beside it.
# Usage: ./start.sh [WORKFOLDER] [PORT]   (needs a display: DISPLAY, e.g. an Xvfb one)
set -e
ROOT="$(cd "$(dirname "$0")" && pwd)"
WORK="$(mkdir -p "${1:-work}" && cd "${1:-work}" && pwd)"
PORT="${2:-14330}"
dotnet build "$ROOT/ScanMajetek.slnx" -v q -nologo >/dev/null
mkdir -p "$WORK/sql"
mono "$ROOT/stubs/SqlServer/bin/Debug/net48/SqlServerStub.exe" "$PORT" "$WORK/sql" &
SQLPID=$!
trap 'kill $SQLPID 2>/dev/null' EXIT
cd "$WORK"
LANG=cs_CZ.UTF-8 MONO_IOMAP=all mono "$ROOT/002_ScanMajetek/src/bin/Debug/net48/ScanMajetek.exe"
