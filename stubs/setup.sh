#!/bin/bash
# Set-up of a fresh Debian machine for the site: installs Mono, xsp4 and libgdiplus when missing, and makes
# stubs/Xsp/bin/xsp4.exe, a copy of Debian's xsp4 patched to start on Mono 6.8 (never committed).
set -e
cd "$(dirname "$0")/.."
if ! dpkg -s mono-complete mono-xsp4 libgdiplus >/dev/null 2>&1; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete mono-xsp4 libgdiplus
fi
if [ ! -f stubs/Xsp/bin/xsp4.exe ]; then
    dotnet build stubs/Xsp -nologo -v q
    mono stubs/Xsp/bin/XspTls.exe /usr/lib/mono/4.5/xsp4.exe stubs/Xsp/bin/xsp4.exe
fi
