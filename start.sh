#!/usr/bin/env bash
# Starts Textprogrammer with the controller stand-in on a pseudo-terminal pair:
# the program's end is /dev/ttyUSB0, the stand-in's end /tmp/textprogrammer-controller.
# Usage: ./start.sh [CONTROLLER_TYPE]   (FW300 if none)
set -e
cd "$(dirname "$0")"
[ -f stubs/ptyioctl.so ] || gcc -shared -fPIC -o stubs/ptyioctl.so stubs/ptyioctl.c -ldl
dotnet build -v q -nologo src/WindowsApplication1.vbproj >/dev/null
dotnet build -v q -nologo stubs/Controller.vbproj >/dev/null
export LC_ALL=de_DE.ISO-8859-1 LD_PRELOAD="$PWD/stubs/ptyioctl.so"
socat pty,raw,echo=0,link=/dev/ttyUSB0 pty,raw,echo=0,link=/tmp/textprogrammer-controller &
helpers=$!
trap 'kill $helpers 2>/dev/null' EXIT
while [ ! -e /tmp/textprogrammer-controller ]; do sleep 0.1; done
mono stubs/bin/Debug/net48/Controller.exe /tmp/textprogrammer-controller "${1:-FW300}" &
helpers="$helpers $!"
mono src/bin/Debug/net48/WindowsApplication1.exe
