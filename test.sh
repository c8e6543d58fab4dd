#!/usr/bin/env bash
# Builds every part and runs the tests (Visual Basic xunit projects under tests/) under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
# The tests run on a licence store of their own, as on a fresh machine: its folders (Mono's
# registry key and the record files of 002_LicenceDB) are private to this run, so a run starts
# the demo that a first run gets and leaves the machine's own store as it was.
if [ -z "${WELTAVEX_TEST_STORE:-}" ]; then
  WELTAVEX_TEST_STORE=1 exec unshare -m --propagation private bash "$0" "$@"
fi
for d in /usr/share/ObleRix /ldfs /etc/mono/registry/LocalMachine/software/oblerix; do
  mkdir -p "$d" && mount -t tmpfs none "$d"
done
export MONO_IOMAP=all
bash stubs/MachineIdentity/seed.sh
dotnet build WeltaVex.slnx -c Release -nologo -clp:ErrorsOnly
# The licence-server stand-in, reached at its fixed address through the proxy setting.
server=$(bash stubs/LicenceServer/start.sh)
trap 'kill "$server" 2>/dev/null || true' EXIT
export http_proxy=http://127.0.0.1:8731
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
status=0 passed=0 failed=0
for dll in tests/*/bin/Release/net48/*.Tests.dll; do
  [ -e "$dll" ] || continue
  dir=$(dirname "$dll") proj=${dll%%/bin/*}
  ns=$(sed -n 's:.*<RootNamespace>\(.*\)</RootNamespace>.*:\1:p' "$proj"/*.vbproj)
  # The runner runs from the tests' folder, as the host runs from the plug-in's: the plug-in finds
  # its files (templates, menu, pictures) beside the program that loaded it.
  cp -n "$(dirname "$runner")"/* "$dir"/
  # Each test class runs in a process of its own: one user's session with the host.
  for cls in $(grep -l '<Fact>' "$proj"/*.vb | xargs sed -n 's/^Public Class \([A-Za-z0-9_]*\).*/\1/p'); do
    xml=$(mktemp)
    timeout 900 xvfb-run -a mono "$dir/xunit.console.exe" "$dll" -noshadow -class "$ns.$cls" -xml "$xml" || status=1
    passed=$((passed + $(grep -o '<assembly [^>]*' "$xml" | grep -o ' passed="[0-9]*"' | grep -o '[0-9]*' || echo 0)))
    failed=$((failed + $(grep -o '<assembly [^>]*' "$xml" | grep -o ' failed="[0-9]*"' | grep -o '[0-9]*' || echo 0)))
  done
done
echo "$passed passed, $failed failed"
exit $status
