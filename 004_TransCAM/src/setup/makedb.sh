#!/bin/sh
# Makes a fresh set of database files from the schemas beside this script (sesam32.sql -> sesam32.mdb, ...):
# SQLite files, as the DAO stand-in (stubs/DAO) reads them. Folder: the argument, or bd/ beside this script.
# Also the reference base that the Paramètres imports read (<program folder>\ref\sesam32rf.mdb), from sesam32.sql:
# in ref/ of the program's build folder, or of the folder given (or the second argument).
out=${1:-$(dirname "$0")/bd}
if [ -n "$1" ]; then ref=${2:-$out/ref}; else ref=$(dirname "$0")/../bin/Debug/net48/ref; fi
mkdir -p "$out" "$ref" || exit 1
for f in "$(dirname "$0")"/*.sql; do
  db="$out/$(basename "$f" .sql).mdb"
  rm -f "$db" && sqlite3 "$db" < "$f" || exit 1
done
rm -f "$ref/sesam32rf.mdb" && sqlite3 "$ref/sesam32rf.mdb" < "$(dirname "$0")/sesam32.sql" || exit 1
