#!/bin/bash
# Runs the given command with the recharge stand-in up on 127.0.0.1:8085, and an X display
# (Xvfb :99) where none is set; stops both when the command ends.
if [ -z "$DISPLAY" ]; then
  Xvfb :99 -screen 0 1024x768x24 >/dev/null 2>&1 & XVFB=$!
  export DISPLAY=:99
fi
python3 "$(dirname "$0")/recharge_server.py" & STUB=$!
trap 'kill $STUB $XVFB 2>/dev/null' EXIT
until (echo > /dev/tcp/127.0.0.1/8085) 2>/dev/null; do sleep 0.2; done
"$@"
