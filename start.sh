#!/usr/bin/env bash
# Starts WireWiz beside the device stand-in of stubs/, which answers on the virtual port /dev/ttyUSB0
# and keeps its settings in stubs/bin/device.state. Needs root (the port's link goes into /dev)
# and an X display.
set -e
cd "$(dirname "$0")"
dotnet build src/WireWiz.vbproj -nologo -v q
dotnet build stubs/Wrs232Device -nologo -v q
. stubs/mono-serial.sh
port=/dev/ttyUSB0
rm -f "$port"
mono stubs/Wrs232Device/bin/Debug/net48/Wrs232Device.exe "$port" stubs/bin/device.state &
device=$!
trap 'kill $device; rm -f "$port"' EXIT
while [ ! -e "$port" ]; do sleep 0.1; done
mono src/bin/Debug/net48/WireWiz.exe
