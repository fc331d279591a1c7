#!/bin/sh
# Makes a fresh set of database files from the schemas beside this script (sesam32.sql -> sesam32.mdb, ...):
# SQLite files, as the DAO stand-in (stubs/DAO) reads them. Folder: the argument, or bd/ beside this script.
out=${1:-$(dirname "$0")/bd}
mkdir -p "$out" || exit 1
for f in "$(dirname "$0")"/*.sql; do
  db="$out/$(basename "$f" .sql).mdb"
  rm -f "$db" && sqlite3 "$db" < "$f" || exit 1
done
