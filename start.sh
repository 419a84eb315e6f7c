#!/usr/bin/env bash
# Builds garvoDex if needed and starts it on the user's display, with a Japanese font for its captions.
set -euo pipefail
cd "$(dirname "$0")"
./build.sh fonts-ipafont-gothic
export MONO_IOMAP=all
export PATH="$PWD/stubs:$PATH"
export LD_LIBRARY_PATH="$PWD/stubs/lib${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
exec mono src/bin/Debug/net48/garvoDex.exe "$@"
