#!/usr/bin/env bash
# Builds fenleLor, prepares the device folder and starts the program under Mono, on this display
# or, where there is none, under xvfb-run.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/fenleLor.vbproj -nologo -v q

# The program names one folder three ways; Windows CE ignores case, Linux does not.
mkdir -p "/program files/fenleLor" "/Program Files"
ln -sfn fenleLor "/program files/fenlelor"
ln -sfn "/program files/fenleLor" "/Program Files/fenleLor"

export MONO_IOMAP=all
program=(mono src/bin/Debug/net48/fenleLor.exe)
if [ -n "${DISPLAY:-}" ]; then "${program[@]}"; else xvfb-run -a "${program[@]}"; fi
