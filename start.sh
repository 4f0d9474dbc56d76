#!/usr/bin/env bash
# Starts the front panel against the instrument stand-in. Builds if needed, then:
#   run/instrument  named pipe: the instrument stand-in's input (value, freq, key, line)
#   run/instrument.log  the commands the panel sent to the instrument
#   run/REMOTE      the remote link's other end (COM2 side, 9600 baud, CR LF) for a controlling program
# The program is started again each time it ends by itself (a restart), as on the unit; everything
# started here stops when it is ended from outside (Ctrl-C, kill).
set -u
cd "$(dirname "$0")"
top=$PWD
app=src/bin/Debug/net48
inst=stubs/Instrument/bin/Debug/net48/Instrument.exe
if [ ! -f $app/Calibrator.exe ] || [ ! -f $inst ] || [ -n "$(find src stubs -newer $app/Calibrator.exe -name '*.vb' -o -newer $app/Calibrator.exe -name '*.c' | head -1)" ]; then
  dotnet build src/Calibrator.vbproj -nologo -v q -clp:ErrorsOnly && dotnet build stubs/Instrument/Instrument.vbproj -nologo -v q -clp:ErrorsOnly || exit 1
fi
mkdir -p /NANDFlash/Settings /NANDFlash/Languages /NANDFlash/SpecUncert /NANDFlash/CalBackup /NANDFlash/CalHistory /NANDFlash/Data /USBDisk run
cp -n src/SpecUncert/8104_Specifications.spec /NANDFlash/SpecUncert/
cd run
rm -f COM6 COM6.dev COM2 REMOTE instrument
pids=()
trap 'kill "${pids[@]}" ${program:-} 2>/dev/null' EXIT
trap 'exit 130' INT TERM
socat pty,link=COM6,raw,echo=0 pty,link=COM6.dev,raw,echo=0 & pids+=($!)
socat pty,link=COM2,raw,echo=0 pty,link=REMOTE,raw,echo=0 & pids+=($!)
mkfifo instrument
exec 3<>instrument
for _ in $(seq 50); do [ -e COM6.dev ] && [ -e REMOTE ] && break; sleep 0.1; done
mono "$top/$inst" COM6.dev "${MODEL:-8104}" <instrument 2>instrument.log & pids+=($!)
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :57 -screen 0 1280x384x24 -nolisten tcp & pids+=($!)
  export DISPLAY=:57
  sleep 1
fi
while :; do
  MONO_IOMAP=all LD_PRELOAD="$top/$app/ptyioctl.so" mono "$top/$app/Calibrator.exe" & program=$!
  wait $program || break
done
