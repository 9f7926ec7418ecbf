#!/bin/sh
# Stand-in for the measuring board: plugs in as a port of the serial port stand-in.
# Usage: stubs/board.sh PORTS_DIR PORT_NAME DESCRIPTION COUNT...
# Writes the port's description, then appends one reading a second, framed as the board
# frames it (e.g. "*0100%" CR LF), cycling through the counts until stopped.
[ $# -ge 4 ] || { echo "usage: $0 PORTS_DIR PORT_NAME DESCRIPTION COUNT..." >&2; exit 2; }
port="$1/$2"
printf '%s\n' "$3" > "$port.description"
touch "$port"
shift 3
while :; do
	for count in "$@"; do
		printf '*%04d%%\r\n' "$count" >> "$port"
		sleep 1
	done
done
