# Sourced by ./start and tests/run from the project's root: gives the run a TMPDIR of its own,
# builds the board's stand-in (ADBoard) and the modem lines' stand-in (modemlines.c), and stops
# what it starts when the run ends.
export TMPDIR=$(mktemp -d)
pids=
trap 'kill $pids 2>/dev/null; rm -rf "$TMPDIR"' EXIT
dotnet build stubs/ADBoard
gcc -shared -fPIC -o "$TMPDIR/modemlines.so" stubs/modemlines.c -ldl

# cable NAME: lays a virtual serial cable (socat). The program's end is linked as the first free
# /dev/ttyUSB<n>, so that the port list shows it, and NAME is set to it; the far end is $TMPDIR/NAME.
cable() {
  local n=0
  while [ -e /dev/ttyUSB$n ]; do n=$((n + 1)); done
  socat pty,raw,echo=0,link=/dev/ttyUSB$n pty,raw,echo=0,link="$TMPDIR/$1" &
  pids="$pids $!"
  while [ ! -e /dev/ttyUSB$n ] || [ ! -e "$TMPDIR/$1" ]; do sleep 0.1; done
  printf -v "$1" %s /dev/ttyUSB$n
}

# board NAME SIGNAL: starts the board's stand-in on the far end of cable NAME, with the signal file.
board() {
  mono stubs/ADBoard/bin/Debug/net48/ADBoard.exe "$TMPDIR/$1" "$2" &
  pids="$pids $!"
}
