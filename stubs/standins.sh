#!/usr/bin/env bash
# Starts the stand-ins of stubs/ that are not running yet, then runs the given command beside them:
# the credential store library on LD_LIBRARY_PATH, MONO_IOMAP=all, the host API stand-in on
# 127.0.0.1:8088, and Xvfb on :99 where no display is set.
set -e
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$here/bin"
[ "$here/bin/libadvapi32.so" -nt "$here/advapi32.c" ] || gcc -shared -fPIC -o "$here/bin/libadvapi32.so" "$here/advapi32.c"
export LD_LIBRARY_PATH="$here/bin${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}" MONO_IOMAP=all
if [ -z "$DISPLAY" ]; then
  export DISPLAY=:99
  [ -e /tmp/.X11-unix/X99 ] || { Xvfb :99 -screen 0 1280x900x24 >/dev/null 2>&1 & sleep 1; }
fi
curl -s -o /dev/null http://127.0.0.1:8088/API/ || { python3 "$here/host.py" 8088 >/dev/null 2>&1 & sleep 1; }
"$@"
