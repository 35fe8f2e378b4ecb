#!/bin/sh
# Builds the stand-in library of winusb_stub.c into stubs/lib, under the four names Mono looks for.
set -e
cd "$(dirname "$0")"
mkdir -p lib
gcc -shared -fPIC -O2 -Wall -o lib/libwinusb_stub.so winusb_stub.c -lpthread
for name in setupapi user32 kernel32 winusb; do ln -sf libwinusb_stub.so "lib/lib$name.so"; done
