#!/bin/sh
# Makes a project database (an SQLite file, named .mdb) from the schema and the sample data in
# src/Quarara.Business.Valsavik/Schema, with the sqlite3 CLI (Debian package sqlite3).
# The sample analysis project's folders (CFIData, CFIAnalysis) become folders beside the database,
# in the folder <name>-analysis; CFIData gets the analysis generator stand-in (stubs/CFIReports) if built.
set -e
if [ -z "$1" ]; then echo "usage: $0 <out.mdb>" >&2; exit 2; fi
schema="$(dirname "$0")/../src/Quarara.Business.Valsavik/Schema"
rm -f "$1"
cat "$schema/ProjectDatabase.sql" "$schema/SampleData.sql" | sqlite3 -bail "$1"
analysis="$(cd "$(dirname "$1")" && pwd)/$(basename "$1" .mdb)-analysis"
rm -rf "$analysis"
mkdir -p "$analysis/CFIData" "$analysis/CFIAnalysis"
sqlite3 -bail "$1" "UPDATE AnalysisProjects SET CFIDataPathName = '$analysis/' || CFIDataPathName, ProjectPathName = '$analysis/' || ProjectPathName;"
generator="$(dirname "$0")/../stubs/CFIReports/bin/Debug/CFIReports.exe"
if [ -f "$generator" ]; then
  cp "$generator" "$analysis/CFIData/"
else
  echo "$0: $generator not built (dotnet build Quarara.sln): analysis runs will not find it" >&2
fi
