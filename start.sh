#!/usr/bin/env bash
# Builds everything, starts the Core service stand-in and the station in the background and the
# devices stand-in in the foreground: type "tag <EPC hex with PC> [antenna] [rssi]" or
# "barcode <text>" here, and "quit" (or Ctrl-D) to stop all three. Needs a display (DISPLAY).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build Brivevik.sln -nologo -v quiet
export MONO_IOMAP=all
mono stubs/CoreService/bin/Debug/CoreService.exe < /dev/null > core-service.log 2>&1 &
core=$!
sleep 2
(cd Brivevik.ScanningStations/bin/Debug && exec mono BrivevikScanningStations.exe) > station.log 2>&1 &
station=$!
trap 'kill $core $station 2>/dev/null' EXIT
mono stubs/Devices/bin/Debug/Devices.exe
