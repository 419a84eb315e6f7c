#!/usr/bin/env bash
# Shared by start.sh and test.sh: installs the Debian packages that are missing (those named as
# arguments too), builds the replacements in stubs/ into stubs/lib, and builds garvoDex when its
# sources are newer than the program.
set -euo pipefail
cd "$(dirname "$0")"
need=()
for p in mono-devel libmono-system-windows-forms4.0-cil zip jlha-utils gcc "$@"; do
    dpkg -s "$p" >/dev/null 2>&1 || need+=("$p")
done
if [ ${#need[@]} -gt 0 ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null
fi
mkdir -p stubs/lib
for lib in zip32j unlha32; do
    if [ ! -f "stubs/lib/lib$lib.so" ] || [ "stubs/$lib.c" -nt "stubs/lib/lib$lib.so" ] || [ stubs/stubrun.h -nt "stubs/lib/lib$lib.so" ]; then
        gcc -shared -fPIC -O2 -Wall -o "stubs/lib/lib$lib.so" "stubs/$lib.c"
    fi
done
exe=src/bin/Debug/net48/garvoDex.exe
if [ ! -f "$exe" ] || [ -n "$(find src stubs/PowerPoint -newer "$exe" -type f -not -path '*/bin/*' -not -path '*/obj/*' | head -1)" ]; then
    dotnet build src/garvoDex.vbproj -nologo -v quiet
fi
