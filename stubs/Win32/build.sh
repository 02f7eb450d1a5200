#!/bin/sh
# Builds the Win32 stand-ins (libkernel32.so, libuser32.so) into the folder given as $1,
# normally the tool's bin folder beside ePAPAIOCRSupportTool.exe.
set -e
out="${1:?usage: build.sh OUTPUT_FOLDER}"
here="$(cd "$(dirname "$0")" && pwd)"
mkdir -p "$out"
gcc -shared -fPIC -O2 -Wall -o "$out/libkernel32.so" "$here/kernel32.c"
gcc -shared -fPIC -O2 -Wall -o "$out/libuser32.so" "$here/user32.c"
