#!/usr/bin/env bash
# Starts the program (bin/Debug/Test.exe, from the folder that holds the driver DLLs) with what
# it needs from stubs/: MariaDB (setup-db.sh), the terminal stand-in (ST on 127.0.0.1:4001, MDA on
# 127.0.0.1:33333), the RS-485 line /dev/ttyUSB0 and the GSM modem /dev/ttyUSB1, both
# pseudo-terminal pairs made by socat whose far sides the stand-in serves. Under Xvfb when there
# is no display. Stops the stand-ins when the program closes.
#   RS485=mda                      the RS-485 line answers as an MDA terminal (default: st)
#   MODEM_TARGET=127.0.0.1:33333   the terminal the modem's calls reach (default: the ST one)
set -euo pipefail
root="$(cd "$(dirname "$0")/.." && pwd)"
[ -f "$root/bin/Debug/Test.exe" ] || dotnet build "$root/Obraria.sln" -nologo -v q
bash "$root/stubs/setup-db.sh"
run="$(mktemp -d)"
pids=()
trap 'kill "${pids[@]}" 2>/dev/null || true' EXIT
socat pty,raw,echo=0,link=/dev/ttyUSB0 pty,raw,echo=0,link="$run/rs485" & pids+=($!)
socat pty,raw,echo=0,link=/dev/ttyUSB1 pty,raw,echo=0,link="$run/modem" & pids+=($!)
while [ ! -e "$run/rs485" ] || [ ! -e "$run/modem" ]; do sleep 0.1; done
mono "$root/stubs/Terminal/bin/Terminal.exe" st tcp:4001 mda tcp:33333 "${RS485:-st}" "pty:$run/rs485" \
  modem "pty:$run/modem=${MODEM_TARGET:-127.0.0.1:4001}" & pids+=($!)
cd "$root/bin/Debug"
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then mono Test.exe; else xvfb-run -a mono Test.exe; fi
