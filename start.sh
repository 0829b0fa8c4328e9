#!/usr/bin/env bash
# Starts VELNEZA as a user starts it, against the stand-ins: builds if needed, starts the board
# stand-in on COM7 in the program's folder ($VELNEZA_DIR, default the build output; boards file:
# $BOARDS, default stubs/boards.txt) and runs VELNEZA.exe from that folder on $DISPLAY. Under a
# bare Xvfb it starts openbox first: Mono raises Form.Activated, where the program's start-up
# runs, only under a window manager.
set -e
here=$(cd "$(dirname "$0")" && pwd)
out=$here/002_VELNEZA/src/bin/Debug/net48
[ -f "$out/VELNEZA.exe" ] || dotnet build "$here/002_VELNEZA/src/VELNEZA.vbproj" >/dev/null
cd "${VELNEZA_DIR:-$out}"
# A window manager names its own window on the root window (the name outlives it, so check both).
wm_window=$(xprop -root _NET_SUPPORTING_WM_CHECK 2>/dev/null | sed -n 's/.*window id # //p')
if [ -z "$wm_window" ] || ! xprop -id "$wm_window" >/dev/null 2>&1; then
    openbox & wm=$!
    sleep 1
fi
./boards "${BOARDS:-$here/stubs/boards.txt}" COM7 & bus=$!
trap 'kill $bus ${wm:-} 2>/dev/null' EXIT
sleep 0.5
LD_PRELOAD=$PWD/libptyshim.so MONO_IOMAP=all mono VELNEZA.exe "$@"
