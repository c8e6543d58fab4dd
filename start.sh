#!/usr/bin/env bash
# Starts the program: the host stand-in (acad.exe) loading the plug-in, with the licence-server
# stand-in and the machine identity it needs. Arguments: an optional drawing file to open.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
bash stubs/MachineIdentity/seed.sh
dotnet build WeltaVex.slnx -c Release -nologo -clp:ErrorsOnly >&2
server=$(bash stubs/LicenceServer/start.sh)
trap 'kill $server 2>/dev/null' EXIT
export http_proxy=http://127.0.0.1:8731
out=005_WeltaVex/src/bin/Release/net48
mono "$out/acad.exe" "$out/WeltaVex.dll" "$@"
