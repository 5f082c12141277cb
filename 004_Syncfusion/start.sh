#!/usr/bin/env bash
# Starts the symbol builder (SymbolBuilder.exe) on a sample site under the current display.
#   bash 004_Syncfusion/start.sh [site folder] [command line]
# The site folder (default /tmp/symbol-builder-site) is made anew: the site database, Media\Palettes
# with the palettes of stubs/SymbolBuilderSite, and beside the program Site.nam, Site.ini and Param.mdb. The
# command line is the one the site's programs take, "<application>,<language>,<user ID>,<user name>"
# (default 1,EN,5,operator1). A messaging daemon (stubs/bin) is started unless one runs (and stopped with the program).
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
site=${1:-/tmp/symbol-builder-site}
app=004_Syncfusion/src/bin/Debug

[ -f stubs/Makefile ] && make -s -C stubs
dotnet build 004_Syncfusion/src/App.vbproj -nologo -v q -clp:ErrorsOnly >/dev/null
dotnet build stubs/SymbolBuilderSite/SampleSite.vbproj -nologo -v q -clp:ErrorsOnly >/dev/null

rm -rf "$site" "$app/Param.mdb"
mkdir -p "$site/Media/Palettes"
cat 001_CollectionBase/src/Database/Site.sql stubs/SymbolBuilderSite/site.sql | sqlite3 "$site/Site.mdb"
cat 001_CollectionBase/src/Database/Param.sql stubs/SymbolBuilderSite/param.sql | sqlite3 "$app/Param.mdb"
mono stubs/SymbolBuilderSite/bin/Debug/SampleSite.exe "$site/Media/Palettes"
: > "$app/Site.nam"
printf 'DbsFolder=%s\r\nDBType=1\r\nLanguage=EN\r\nMultiSite=0\r\nFontName=DejaVu Sans\r\nCharSet=0\r\n' "$site" > "$app/Site.ini"

if ! (exec 3<>/dev/tcp/127.0.0.1/4803) 2>/dev/null; then
    mkdir -p out
    stubs/bin/spread-daemon > out/004-spread-daemon.log 2>&1 &
    trap "kill $! 2>/dev/null" EXIT
    sleep 0.3
fi
mono "$app/SymbolBuilder.exe" "${2:-1,EN,5,operator1}"
