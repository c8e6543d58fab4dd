#!/usr/bin/env bash
# Starts the licence-server stand-in (stubs/LicenceServer) in the background on 127.0.0.1:8731
# (or the port given as $1) and prints its process id. It refuses every request.
# The plug-in's fixed server address reaches it through this machine's proxy setting, which
# Mono's web stack honours; set it in the shell that runs the host or the tests:
#   export http_proxy=http://127.0.0.1:8731
# This script exports nothing itself.
set -euo pipefail
cd "$(dirname "$0")"
exe=bin/Release/net48/LicenceServer.exe
[ -e "$exe" ] || dotnet build LicenceServer.vbproj -c Release -nologo -clp:ErrorsOnly >&2
nohup mono "$exe" "${1:-8731}" >/dev/null 2>&1 &
pid=$!
# Waits (up to 10 s) until it listens.
for _ in $(seq 100); do (: </dev/tcp/127.0.0.1/"${1:-8731}") 2>/dev/null && break; sleep 0.1; done
echo $pid
