#!/usr/bin/env bash
# Builds the sample site (stands in for the host's configuration) into a folder, by default the folder
# of ActiveAlarms.exe, which its Site.ini takes as DbsFolder:
#   Site.mdb   the schema 001_CollectionBase/src/Database/Site.sql, site-data.sql and this machine's PC row
#   Param.mdb  the schema Param.sql and param-data.sql
#   Media/     palettes, map pictures, map diagrams and Media/Icons, written by MakeSite with the stand-in's classes
#   AME/       the folder of the alarm monitor's log (PleaseWiteToLandeVelLogFile.txt switches it on)
# The start scripts (run-001.sh, 003_Syncfusion/start.sh) lay it only when the folder holds no Site.mdb;
# run this to lay it anew.
# Usage: bash stubs/SampleSite/setup.sh [folder]
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
root=$(cd "$here/../.." && pwd)
dest=${1:-$root/001_CollectionBase/src/bin/Debug}
schema=$root/001_CollectionBase/src/Database
mkdir -p "$dest/AME"
rm -f "$dest/Site.mdb" "$dest/Param.mdb"
sqlite3 "$dest/Site.mdb" < "$schema/Site.sql"
sqlite3 "$dest/Site.mdb" < "$here/site-data.sql"
# The program finds its site through the PC row named as this machine.
sqlite3 "$dest/Site.mdb" ".parameter set :name '$(hostname)'" "INSERT INTO PC (ID, PC_Name, SOC) VALUES (1, :name, 1);"
sqlite3 "$dest/Param.mdb" < "$schema/Param.sql"
sqlite3 "$dest/Param.mdb" < "$here/param-data.sql"
tool=$here/MakeSite/bin/Debug/MakeSite.exe
[ -f "$tool" ] || dotnet build "$here/MakeSite/MakeSite.vbproj" -nologo -v q -clp:ErrorsOnly
mono "$tool" "$dest" "$dest/Site.mdb"
# The designer's image tool opens <DbsFolder>\media\Icons: the lower-case spelling names Media too.
ln -sfn Media "$dest/media"
