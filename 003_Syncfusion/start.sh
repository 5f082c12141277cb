#!/usr/bin/env bash
# Starts the map designer (Position.exe) on the sample site under the current display ($DISPLAY).
#   bash 003_Syncfusion/start.sh [command line]
# The site is the alarm monitor's (001_CollectionBase/src/bin/Debug, which its Site.ini takes as
# DbsFolder), laid by stubs/SampleSite/setup.sh only when it is not there yet; Param.mdb is copied
# from it beside the program. The command line is the one the site's programs take,
# "<application>,<language>,<user ID>,<user name>" (when none is given 1,EN,5,operator1: read-write on
# site 1; an empty one is passed on).
# A messaging daemon (stubs/bin) is started unless one runs (and stopped with the program); error
# reports go to it.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
app=$PWD/003_Syncfusion/src/bin/Debug
site=$PWD/001_CollectionBase/src/bin/Debug

[ -f stubs/Makefile ] && make -s -C stubs
dotnet build 003_Syncfusion/src/App.vbproj -nologo -v q -clp:ErrorsOnly >/dev/null
[ -f "$site/Site.mdb" ] || bash stubs/SampleSite/setup.sh "$site"
cp "$site/Param.mdb" "$app/Param.mdb"
: > "$app/Site.nam"
printf 'DbsFolder=%s\r\nDBType=1\r\nLanguage=EN\r\nMultiSite=0\r\nFontName=DejaVu Sans\r\nCharSet=0\r\n' "$site" > "$app/Site.ini"

if ! (exec 3<>/dev/tcp/127.0.0.1/4803) 2>/dev/null; then
    mkdir -p out
    stubs/bin/spread-daemon > out/003-spread-daemon.log 2>&1 &
    trap "kill $! 2>/dev/null" EXIT
    sleep 0.3
fi
mono "$app/Position.exe" "${1-1,EN,5,operator1}"
