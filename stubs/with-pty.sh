#!/bin/sh
# Runs a command with stubs/ptyioctl.so preloaded (built here with gcc when missing), so that
# Mono's SerialPort opens the stand-in unit's pseudo-terminal as it would a real serial port.
# Usage: bash stubs/with-pty.sh COMMAND [ARGS...]
set -e
here=$(cd "$(dirname "$0")" && pwd)
[ -f "$here/ptyioctl.so" ] || gcc -shared -fPIC -o "$here/ptyioctl.so" "$here/ptyioctl.c" -ldl
LD_PRELOAD=$here/ptyioctl.so exec "$@"
