#!/usr/bin/env bash
# Starts the stand-ins named in the README (a display if there is none, the serial line with the
# meter and modem on its far end), runs the command given with them in reach, then stops them.
# Logs: $STUBS_LOG/meter.log (every frame the meter takes), $STUBS_LOG/opened.log (what
# notepad.exe and the browser were asked to open).
set -e
here=$(cd "$(dirname "$0")" && pwd)
gcc -shared -fPIC -O2 -o "$here/serialpty.so" "$here/serialpty.c" -ldl
gcc -shared -fPIC -O2 -o "$here/libkernel32.so" "$here/kernel32.c"
dotnet build -nologo -v q "$here/Meter/Meter.vbproj" >/dev/null
export STUBS_LOG=${STUBS_LOG:-/tmp/obnozo-stubs}
mkdir -p "$STUBS_LOG"
pids=()
trap 'kill "${pids[@]}" 2>/dev/null || true' EXIT
if [ -z "$DISPLAY" ]; then
  n=97
  while [ -e /tmp/.X$n-lock ]; do n=$((n + 1)); done
  Xvfb :$n -screen 0 1280x800x24 -nolisten tcp >/dev/null 2>&1 & pids+=($!)
  export DISPLAY=:$n
fi
[ -L /dev/ttyUSB0 ] && rm -f /dev/ttyUSB0
socat pty,raw,echo=0,link=/dev/ttyUSB0 \
  EXEC:"mono $here/Meter/bin/Debug/net48/Meter.exe --log $STUBS_LOG/meter.log" & pids+=($!)
for i in $(seq 100); do [ -e /dev/ttyUSB0 ] && break; sleep 0.1; done
export LANG=ru_RU.UTF-8 DOTNET_CLI_UI_LANGUAGE=en PATH="$here:$PATH" LD_LIBRARY_PATH="$here${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
LD_PRELOAD="$here/serialpty.so" "$@"
