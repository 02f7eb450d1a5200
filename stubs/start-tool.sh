#!/usr/bin/env bash
# Starts the tool on this machine: builds it, starts the stand-ins (SQL Server, e-PAP cloud Web API, attestation)
# and runs the install stand-in into ${EPAP_STANDIN_ROOT:-~/ePAPStandIn}, then runs the tool under mono; the
# stand-ins stop when the tool ends.  Run from anywhere:  bash stubs/start-tool.sh
set -eu
cd "$(dirname "$0")/.."
. stubs/standins.sh
standins_build
trap standins_stop EXIT
root=${EPAP_STANDIN_ROOT:-$HOME/ePAPStandIn}
standins_start "$root"
echo "stand-in folder: $root"
MONO_IOMAP=all mono ePAPAIOCRSupportTool/src/bin/Debug/net48/ePAPAIOCRSupportTool.exe
