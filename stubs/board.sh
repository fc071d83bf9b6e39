#!/usr/bin/env bash
# Stand-in for the vehicle's board, the device at the far end of the serial cable. It opens a
# virtual serial line, a pseudo-terminal linked at the path given (raw, echo off), and prints each
# byte it receives, in hex, one a line, as it arrives. When the program disconnects, the line
# closes and is opened again at the same path, so Connect works again.
# Usage: stubs/board.sh PATH
while true; do
  socat -u PTY,link="$1",raw,echo=0,wait-slave STDOUT
done | stdbuf -i0 -o0 od -An -tx1 -v -w1
