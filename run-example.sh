#!/usr/bin/env bash
# Builds everything, starts the SQL Server stand-in and runs the example caller (examples/Ornek).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build ElleVelObredex.slnx -nologo -v q -clp:ErrorsOnly
source stubs/SqlServer/start.sh
mono examples/Ornek/bin/Debug/net48/Ornek.exe "$OBREDEX_SQL"
