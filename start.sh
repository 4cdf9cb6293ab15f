#!/bin/bash
# Starts TalroRio as a user runs it here: builds it, creates its database from src/telnomex.sql when
# there is none, sets up the printer stand-in, links the dongle stand-in to /dev/ttyUSB0 through
# socat and starts the program (under Xvfb where there is no display). Each line typed here goes to
# the program as a unit's message, e.g. 1,SDAT,0,1,1,0201,1,S600,2612150930,7,door; every command
# the program sends the dongle is printed. Ctrl-D ends the dongle, socat and the program.
set -e
cd "$(dirname "$0")"
dotnet build -v q src/TalroRio.vbproj
dotnet build -v q stubs/Dongle/Dongle.vbproj
db="/usr/share/Telnomex/Validation Suite/telnomex.mdb"
[ -f "$db" ] || { mkdir -p "$(dirname "$db")"; sqlite3 "$db" < src/telnomex.sql; }
bash stubs/printer.sh
socat pty,raw,echo=0,link=/dev/ttyUSB0 pty,raw,echo=0,link=/tmp/talrorio-dongle &
sleep 1
if [ -n "$DISPLAY" ]; then run=(); else run=(xvfb-run -a); fi
"${run[@]}" mono src/bin/Debug/net48/TalroRio.exe &
# Ends the program, then socat. Under xvfb-run the program is its child; xvfb-run then ends its Xvfb.
trap 'pkill -P $! mono || kill $!; kill %1; wait' EXIT
mono stubs/Dongle/bin/Debug/net48/Dongle.exe /tmp/talrorio-dongle 00:1a:7d:da:71:13
