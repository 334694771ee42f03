#!/bin/bash
# Builds the program and the stand-ins of stubs/ where they are out of date, and starts it under
# Mono. Without a display it opens on a virtual one (Xvfb). Arguments go to the program (/?,
# /debug, /testing, /vta_value=N, a .csv file given by a path relative to the current folder:
# the program takes an argument that starts with / for a switch).
here="$(cd "$(dirname "$0")" && pwd)"
[ "$here/stubs/bin/libkernel32.so" -nt "$here/stubs/kernel32.c" ] || sh "$here/stubs/build.sh" || exit 1
dotnet build "$here/src" -c Release -v q -nologo > /dev/null || exit 1
export MONO_IOMAP=all LD_LIBRARY_PATH="$here/stubs/bin" PATH="$here/stubs:$PATH"
if [ -z "$DISPLAY" ]; then exec xvfb-run -a mono "$here/src/bin/Release/net48/zenrovia.exe" "$@"; fi
exec mono "$here/src/bin/Release/net48/zenrovia.exe" "$@"
