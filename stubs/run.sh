#!/bin/sh
# Builds the program and the stand-ins, starts two stand-in svchost processes (one
# hosting three services, one hosting none) and runs the program against them, under
# xvfb-run when there is no display. The stand-in processes stop when it exits.
cd "$(dirname "$0")/.." || exit 1
make -C stubs && dotnet build src || exit 1
stubs/svchost "Dhcp=DHCP Client" "Dnscache=DNS Client" "EventLog=Windows Event Log" &
hosting=$!
stubs/svchost &
empty=$!
trap 'kill $hosting $empty' EXIT
trap 'exit 1' INT TERM
export LD_LIBRARY_PATH="$PWD/stubs"
if [ -n "$DISPLAY" ]; then
    mono src/bin/Debug/net48/GetServicesInSvchost.exe
else
    xvfb-run -a -s -noreset mono src/bin/Debug/net48/GetServicesInSvchost.exe
fi
