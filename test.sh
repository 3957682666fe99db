#!/bin/sh
# Builds the program, its stand-ins and the tests, and runs the tests under Mono.
set -e
cd "$(dirname "$0")"
mkdir -p stubs/bin
gcc -shared -fPIC -O2 -o stubs/bin/libkernel32.so stubs/kernel32.c -ldl
dotnet build -v q -nologo tests/STS.Tests.vbproj
cd tests/bin/Debug/net48
MONO_IOMAP=all LD_PRELOAD="$(cd ../../../../stubs/bin && pwd)/libkernel32.so" xvfb-run -a mono xunit.console.exe STS.Tests.dll
