#!/bin/sh
# Starts the stand-in unit (stubs/unit) on a serial line: socat makes a pseudo-terminal, linked as
# /dev/ttyUSB0 (root only), and runs the unit on its other end, answering from DATAFILE.
# Usage: bash stubs/unit.sh DATAFILE        (stop it with Ctrl+C)
set -e
here=$(cd "$(dirname "$0")" && pwd)
exe=$here/unit/bin/Debug/net48/unit.exe
[ -f "$exe" ] || dotnet build "$here/unit" -v q -nologo >&2
exec socat pty,raw,echo=0,link=/dev/ttyUSB0 EXEC:"mono $exe $(realpath "$1")"
