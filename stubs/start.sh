#!/usr/bin/env bash
# Start command, not part of the program: builds the program, the device stand-in, the launcher and
# the LD_PRELOAD library, starts the device stand-in in the background at the port given (default
# /dev/ttyUSB0; creating it needs root), runs the program through the launcher, and stops the
# stand-in when the program exits.
set -e
cd "$(dirname "$0")/.."
port=${1:-/dev/ttyUSB0}
dotnet build stubs/Launcher -nologo -v q
dotnet build stubs/Device -nologo -v q
gcc -shared -fPIC -O2 -o stubs/ptyserial.so stubs/ptyserial.c -ldl
rm -f "$port"
mono stubs/Device/bin/Debug/net48/PixelConverterDevice.exe "$port" "${TMPDIR:-/tmp}/pixelconverter-flash.bin" &
device=$!
trap 'kill $device; rm -f "$port"' EXIT
until [ -L "$port" ]; do sleep 0.1; done
LD_PRELOAD=$PWD/stubs/ptyserial.so mono stubs/Launcher/bin/Debug/net48/Launcher.exe
