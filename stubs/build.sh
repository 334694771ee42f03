#!/bin/sh
# Builds the INI stand-in (stubs/kernel32.c) as stubs/bin/libkernel32.so, where Mono finds it
# through LD_LIBRARY_PATH.
cd "$(dirname "$0")" && mkdir -p bin && gcc -shared -fPIC -O2 -o bin/libkernel32.so kernel32.c
