#!/usr/bin/env bash
# Builds URL Manager and starts it under Mono (see README).
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
"$here/install.sh"
dotnet build "$here/002_URLManager/src/URLManager.vbproj" -nologo -v q
# Mono maps the hosts file path \drivers\etc\hosts to /drivers/etc/hosts (Environment.SystemDirectory is empty).
sudo=""; [ "$(id -u)" -ne 0 ] && sudo="sudo"
[ -d /drivers/etc ] || $sudo mkdir -p /drivers/etc
[ -w /drivers/etc ] || $sudo chmod a+rwx /drivers/etc
export MONO_IOMAP=all PATH="$here/stubs:$HOME/.dotnet/tools:$PATH"
cd "$here/002_URLManager/src/bin/Debug/net48"
if [ -z "${DISPLAY:-}" ]; then
  exec xvfb-run -a -s "-screen 0 1280x900x24" mono URLManager.exe "$@"
fi
exec mono URLManager.exe "$@"
