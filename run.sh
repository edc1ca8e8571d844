#!/bin/bash
# Starts the updater under Mono in the folder run/, with the receiver stand-in (stubs/receiver) on a
# pseudo-terminal pair made by socat and linked there as COM3, and the receiver's row in the device
# table of the WMI stand-in (stubs/Wmi.vb). Usage: ./run.sh [DESTINATION-BYTE | none]
# DESTINATION-BYTE defaults to 49 (&H31, destination CE2127); "none" starts with no receiver.
set -e
cd "$(dirname "$0")"
dotnet build -nologo -v q src >/dev/null
dotnet build -nologo -v q stubs/receiver >/dev/null
mkdir -p run
cd run
# PrevInstance looks for other processes of the program's name: Mono names a process after its binary.
cp -f /usr/bin/mono-sgen DWRS02DUpdater
rm -f devices.txt COM3 receiver
helpers=""
if [ "${1:-49}" != none ]; then
    socat pty,raw,echo=0,link=COM3 pty,raw,echo=0,link=receiver & helpers=$!
    sleep 1
    mono ../stubs/receiver/bin/Debug/net48/Receiver.exe receiver "${1:-49}" received.bin & helpers="$helpers $!"
    echo '{4D36E978-E325-11CE-BFC1-08002BE10318}, USB\VID_054C&PID_06A6\6&2F1A3C&0&1, USB Serial Port (COM3)' > devices.txt
fi
./DWRS02DUpdater ../src/bin/Debug/net48/DWRS02DUpdater.exe || true
[ -z "$helpers" ] || { kill $helpers && wait; } 2> /dev/null
