#!/bin/bash
# Start script for NorveVex with the stand-in device (stubs/Geraet, a plain stand-in for the
# measuring device, not a copy of it). It builds nothing: src/ and stubs/Geraet must be built.
#   stubs/start.sh COMMAND [ARGS...]
# runs COMMAND (the program, or the tests) with the stand-in behind the serial port /dev/ttyUSB0
# and stops the stand-in after. GERAET_DATEN names the stand-in's data file (its state, written
# back on every change); unset, a copy of stubs/geraet.txt is used; empty, no stand-in starts.
# Under Mono, SerialPort opens a pseudo-terminal only with a config that maps its set_signal to
# isatty, and /dev/ttyS* (the machine's console) is masked with /dev/null in a private mount
# namespace, so the device search never writes to it.
set -u
hier=$(cd "$(dirname "$0")" && pwd)

if [ -z "${NORVEVEX_NAMENSRAUM:-}" ]; then
    config=$(mktemp)
    sed '/<dllmap dll="MonoPosixHelper"/i <dllmap dll="MonoPosixHelper" os="!windows"><dllentry dll="libc.so.6" name="set_signal" target="isatty"/></dllmap>' /etc/mono/config > "$config"
    export MONO_ENV_OPTIONS="--config $config" NORVEVEX_NAMENSRAUM=1
    unshare -m --propagation private bash -c 'for t in /dev/ttyS*; do mount --bind /dev/null "$t"; done; exec bash "$@"' - "$0" "$@"
    rc=$?
    rm -f "$config"
    exit $rc
fi

if [ -z "${GERAET_DATEN+x}" ]; then
    GERAET_DATEN=$(mktemp)
    cp "$hier/geraet.txt" "$GERAET_DATEN"
fi
if [ -n "$GERAET_DATEN" ]; then
    socat pty,raw,echo=0,link=/dev/ttyUSB0 EXEC:"mono $hier/Geraet/bin/Debug/net48/Geraet.exe $GERAET_DATEN" &
    geraet=$!
    # Ready once the stand-in answers through the port.
    for i in $(seq 100); do [ -e /dev/ttyUSB0 ] && break; sleep 0.1; done
    exec 3<>/dev/ttyUSB0
    echo "IDN:GET:TYPE" >&3
    read -r -t 20 antwort <&3
    exec 3>&-
fi

"$@"
rc=$?
if [ -n "${geraet:-}" ]; then
    kill "$geraet"
    wait "$geraet"
    rm -f /dev/ttyUSB0
fi
exit $rc
