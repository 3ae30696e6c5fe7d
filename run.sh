#!/usr/bin/env bash
# Starts a program of the suite with mono, with the settings the stand-ins need:
#   ./run.sh Statistiche.exe [arguments]     ./run.sh expoacc.exe <arguments>
set -u
cd "$(dirname "$0")"
source stubs/env.sh
program=$1; shift
exec mono "bin/$program" "$@"
