#!/bin/bash
# Installs what the page and its tests need (Debian's packages, NuGet) and builds the page into src/bin. Run as root.
set -e
cd "$(dirname "$0")"
packages="mono-complete mono-fastcgi-server4 nginx postgresql-15 postgresql-15-orafce curl"
if ! dpkg -s $packages >/dev/null 2>&1; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $packages >/dev/null
fi
dotnet build src/App.vbproj
