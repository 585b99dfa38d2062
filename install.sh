#!/usr/bin/env bash
# Installs what URL Manager needs to build, run and be tested on Debian beside the .NET SDK:
# Mono with Windows Forms, a virtual display, nslookup and ping, and PowerShell as a .NET tool.
# Installs only what is missing.
set -euo pipefail
packages=(mono-runtime mono-devel libmono-system-windows-forms4.0-cil xvfb xauth bind9-dnsutils iputils-ping)
missing=()
for p in "${packages[@]}"; do
  dpkg -s "$p" >/dev/null 2>&1 || missing+=("$p")
done
if [ ${#missing[@]} -gt 0 ]; then
  sudo=""; [ "$(id -u)" -ne 0 ] && sudo="sudo"
  $sudo apt-get update -qq
  DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y -qq "${missing[@]}" >/dev/null
fi
if ! command -v pwsh >/dev/null 2>&1 && [ ! -x "$HOME/.dotnet/tools/pwsh" ]; then
  dotnet tool install --global PowerShell --version 7.6.10 >/dev/null
fi
