#!/usr/bin/env bash
# Stand-in for the machine identity that Windows would hold and Mono's registry lacks:
#   HKLM\SOFTWARE\Microsoft\MSLicensing\HardwareID\ClientHWID (binary; 002 takes its first 16 bytes as the AES IV)
#   a subkey of the user's HKCU\IDENTITIES (004 takes the first subkey's name as the user-level record id).
# Seeds them in Mono's registry files with random values (never a licence). Existing values stay as they are.
# Mono keeps HKLM under MONO_REGISTRY_PATH, else <machine.config dir>/../registry (/etc/mono/registry),
# and HKCU under ~/.mono/registry; key names are lower-case folders, values in values.xml.
set -euo pipefail
machine=${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/microsoft/mslicensing/hardwareid
user=~/.mono/registry/CurrentUser/identities
mkdir -p "$machine" "$user"
if ! grep -qs 'name="ClientHWID"' "$machine/values.xml"; then
  [ -s "$machine/values.xml" ] || printf '<values>\n</values>\n' > "$machine/values.xml"
  hwid=$(head -c 20 /dev/urandom | base64)
  sed -i "s|</values>|<value name=\"ClientHWID\"\ntype=\"bytearray\">$hwid</value>\n</values>|" "$machine/values.xml"
fi
if [ -z "$(ls -A "$user")" ]; then
  mkdir "$user/{$(cat /proc/sys/kernel/random/uuid)}"
fi
