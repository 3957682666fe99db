#!/bin/bash
# Start command: builds what is missing, lays the pty cable, starts the tester stand-in in this
# terminal (type: sol N on | sol N off | sw N on | sw N off) and the program through the serial
# event host, on this display (xvfb-run where there is none). Cleans up when the program closes.
set -e
cd "$(dirname "$0")"
mkdir -p stubs/bin
gcc -shared -fPIC -O2 -o stubs/bin/libkernel32.so stubs/kernel32.c -ldl
dotnet build -v q -nologo stubs/Tester/Tester.vbproj
dotnet build -v q -nologo stubs/SerialHost/SerialHost.vbproj
exe=$PWD/stubs/SerialHost/bin/Debug/net48
port=$exe/tty.sts

# The cable: a pty pair, the program's end beside the exe, the tester's end beside it.
rm -f "$port" "$exe/tty.tester"
socat pty,raw,echo=0,link="$port" pty,raw,echo=0,link="$exe/tty.tester" &
cable=$!
trap 'kill $tester $cable 2>/dev/null' EXIT
while [ ! -e "$exe/tty.tester" ]; do sleep 0.1; done

# SETTING.ini [COM] No names the program's end; the rest of the file stays as it is.
touch "$exe/SETTING.ini"
awk -v p="$port" '
    /^\[/ { if (com && !done) { print "No=" p "\r"; done = 1 }; com = /^\[COM\]/ }
    com && /^No=/ { $0 = "No=" p "\r"; done = 1 }
    { print }
    END { if (!done) { if (!com) print "[COM]\r"; print "No=" p "\r" } }' "$exe/SETTING.ini" > "$exe/SETTING.ini.new"
mv "$exe/SETTING.ini.new" "$exe/SETTING.ini"

mono stubs/Tester/bin/Debug/net48/Tester.exe "$exe/tty.tester" "$@" <&0 &
tester=$!

[ -n "$DISPLAY" ] || xvfb="xvfb-run -a"
cd "$exe"
LD_PRELOAD="$(cd ../../../../bin && pwd)/libkernel32.so" MONO_IOMAP=all FONTCONFIG_FILE="$(cd ../../../.. && pwd)/fonts.conf" \
    $xvfb mono SerialHost.exe
