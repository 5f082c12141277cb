#!/usr/bin/env bash
# Starts the alarm monitor on the sample site under the current display ($DISPLAY): the messaging
# daemon, the host stand-in serving alarms.xml / io.xml / modes.xml, then ActiveAlarms as operator 5
# (read-write, every right) with the command line AUTH,LANG,USERID,USERNAME. Stops the two helpers
# when the program ends. Builds first when ActiveAlarms.exe is missing. The sample site is laid
# (setup.sh) in the program's folder only when it is not there yet; the map designer uses it too.
# SPREAD_PORT (default 4803, as Site.ini says) moves the daemon elsewhere, through the client
# library's TSPD_DAEMON.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
root=$(cd "$here/../.." && pwd)
exe=$root/001_CollectionBase/src/bin/Debug
[ -f "$exe/ActiveAlarms.exe" ] || bash "$root/build.sh" --no-test
[ -f "$exe/Site.mdb" ] || bash "$here/setup.sh" "$exe"
port=${SPREAD_PORT:-4803}
export MONO_IOMAP=all LANG=C.UTF-8 TSPD_DAEMON=$port@127.0.0.1
mkdir -p "$root/out"
"$root/stubs/bin/spread-daemon" -p "$port" -a 127.0.0.1 > "$root/out/001-spread-daemon.log" 2>&1 &
daemon=$!
sleep 0.5
"$root/stubs/bin/host-standin" -d "$port@127.0.0.1" -g op1 -a "$here/alarms.xml" -i "$here/io.xml" -m "$here/modes.xml" \
    < /dev/null > "$root/out/001-host-standin.log" 2>&1 &
host=$!
trap 'kill $host $daemon 2>/dev/null' EXIT
cd "$exe"
mono ActiveAlarms.exe 1111111111111,EN,5,operator1
