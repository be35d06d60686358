#!/bin/bash
# Builds the program and its stand-ins into build/: build/app holds WindowsApplication1.exe,
# libwinmm.so and fspk.exe; build/libpathfix.so is preloaded by the start and test commands.
# Installs what it needs first (Debian's mono-complete, libgdiplus, xvfb, gcc).
set -e
cd "$(dirname "$0")"
need=""
command -v mono >/dev/null || need="$need mono-complete"
[ -e /usr/lib/libgdiplus.so ] || [ -e /usr/lib/x86_64-linux-gnu/libgdiplus.so.0 ] || need="$need libgdiplus"
command -v xvfb-run >/dev/null || need="$need xvfb xauth"
command -v gcc >/dev/null || need="$need gcc"
if [ -n "$need" ]; then
    apt-get update -q >/dev/null
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q $need >/dev/null
fi
mkdir -p build/app
gcc -shared -fPIC -O2 -o build/libpathfix.so stubs/pathfix.c -ldl
gcc -shared -fPIC -O2 -o build/app/libwinmm.so stubs/winmm.c
dotnet build src -c Release -o build/app -nologo -v q
dotnet build stubs/fspk -c Release -o build/fspk -nologo -v q
cp build/fspk/fspk.exe build/app/
