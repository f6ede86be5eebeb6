#!/usr/bin/env bash
# Builds fenleLor, prepares the device folder, starts the SQL Server stand-in on 127.0.0.1,1433
# (its database, made on first start with the sample data, is stubs/SqlServer/bin/central.db)
# and starts the program under Mono, on this display or, where there is none, under xvfb-run.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build fenleLor.sln -nologo -v q

# The program names one folder three ways; Windows CE ignores case, Linux does not.
mkdir -p "/program files/fenleLor" "/Program Files"
ln -sfn fenleLor "/program files/fenlelor"
ln -sfn "/program files/fenleLor" "/Program Files/fenleLor"

mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe stubs/SqlServer/bin/central.db "${PORT:-1433}" stubs/SqlServer/sample.sql &
server=$!
trap 'kill $server' EXIT

export MONO_IOMAP=all
program=(mono src/bin/Debug/net48/fenleLor.exe)
if [ -n "${DISPLAY:-}" ]; then "${program[@]}"; else xvfb-run -a "${program[@]}"; fi
