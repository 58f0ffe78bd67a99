#!/usr/bin/env bash
# Starts DALDATRA together with the SQL Server stand-in (stubs/SqlServer) that src/CFG_MULTISERVER.INI
# points at. Further SQL scripts given here, such as rows to put into the tables, run after the database
# script.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q -clp:ErrorsOnly
dotnet build src/DALDATRA.vbproj -nologo -v q -clp:ErrorsOnly
scripts=(src/CS_GL_CODEMAKER3.sql)
for script in "$@"; do scripts+=("$(realpath "$script")"); done
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll 14330 "${scripts[@]}" &
trap "kill $!" EXIT
cd src/bin/Debug/net48
MONO_IOMAP=all mono DALDATRA.exe
