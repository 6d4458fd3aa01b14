#!/bin/sh
# Builds the sample GIMS database (SQLite, as the program's .mdb files are here) from gims_sample.sql.
# Usage: make_gims_sample.sh <database file>   (tables are added to the file if it exists)
set -e
sqlite3 "$1" < "$(dirname "$0")/gims_sample.sql"
