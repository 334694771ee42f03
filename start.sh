#!/bin/bash
# Builds the program if needed and starts it under Mono with the stand-ins of stubs/. Without a
# display it opens on a virtual one (Xvfb). Arguments go to the program (/?, /debug, a .csv file).
cd "$(dirname "$0")"
[ -f stubs/bin/libkernel32.so ] || sh stubs/build.sh || exit 1
[ -f src/bin/Release/net48/zenrovia.exe ] || dotnet build src -c Release -v q -nologo || exit 1
export MONO_IOMAP=all LD_LIBRARY_PATH="$PWD/stubs/bin" PATH="$PWD/stubs:$PATH"
if [ -z "$DISPLAY" ]; then exec xvfb-run -a mono src/bin/Release/net48/zenrovia.exe "$@"; fi
exec mono src/bin/Release/net48/zenrovia.exe "$@"
