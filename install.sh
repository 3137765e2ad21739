#!/bin/bash
# Installs what the page and its tests need (Debian's packages, npm, NuGet) and builds the page into src/bin. Run as root.
set -e
cd "$(dirname "$0")"
packages="mono-complete mono-fastcgi-server4 nginx postgresql-15 postgresql-15-orafce chromium chromium-driver curl"
if ! dpkg -s $packages >/dev/null 2>&1; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $packages >/dev/null
fi
npm ci --no-audit --no-fund
dotnet build src/App.vbproj
