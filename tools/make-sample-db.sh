#!/bin/sh
# Makes a project database (an SQLite file, named .mdb) from the schema and the sample data in
# 014_QuararaBusinessValsavik/src/Schema, with the sqlite3 CLI (Debian package sqlite3).
set -e
if [ -z "$1" ]; then echo "usage: $0 <out.mdb>" >&2; exit 2; fi
schema="$(dirname "$0")/../014_QuararaBusinessValsavik/src/Schema"
rm -f "$1"
cat "$schema/ProjectDatabase.sql" "$schema/SampleData.sql" | sqlite3 -bail "$1"
