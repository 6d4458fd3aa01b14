#!/bin/sh
# Makes the program's databases (SQLite files, read through the OleDb stand-in in stubs/OleDb) from the SQL text
# in sql/: the empty SRS export template AP4/SNS7_0.mdb, the Article 5 databases, and the samples in Samples/
# (an SRS database; IFIC, SPS and AP30B databases of the same layout, the AP30B one with two Appendix 30B
# filings more; the ITU space reference database),
# and the empty databases the other schemas take their fields from.
# Usage: sh make-databases.sh [output folder, default: this folder]
set -e
src=$(cd "$(dirname "$0")" && pwd)
out=${1:-$src}
# Text columns compare without case, as Jet's do.
mk() { f="$out/$1"; shift; mkdir -p "$(dirname "$f")"; rm -f "$f"
  cat "$@" | sed -E '/^CREATE TABLE/ s/ (TEXT\([0-9]+\)|MEMO)( *[,)]| +NOT)/ \1 COLLATE NOCASE\2/gI' | sqlite3 "$f"; }
mk AP4/SNS7_0.mdb "$src/sql/srs_tables.sql"
mk Samples/SRS_sample.mdb "$src/sql/srs_tables.sql" "$src/sql/srs_sample.sql"
mk Samples/IFIC2900.mdb "$src/sql/srs_tables.sql" "$src/sql/srs_sample.sql"
mk Samples/SPS_ALL_IFIC2900.mdb "$src/sql/srs_tables.sql" "$src/sql/srs_sample.sql"
mk Samples/30B_2900.mdb "$src/sql/srs_tables.sql" "$src/sql/srs_sample.sql" "$src/sql/ap30b_sample.sql"
mk Samples/SpaceRefdb.mdb "$src/sql/refdb.sql"
mk art5_wrc12-db.mdb "$src/sql/art5.sql"
mk art5_wrc15-db.mdb "$src/sql/art5.sql"
mk art5_wrc19-db.mdb "$src/sql/art5.sql"
mk art5_wrc23-db.mdb "$src/sql/art5.sql"
mk SPACETRACK.mdb "$src/sql/spacetrack.sql"
mk UCS.mdb "$src/sql/ucs.sql"
mk SNL_B.mdb "$src/sql/snl_b.sql"
mk SNL_C.mdb "$src/sql/snl_c.sql"
mk SNL_BIU.mdb "$src/sql/snl_biu.sql"
mk SNL_SUS.mdb "$src/sql/snl_sus.sql"
mk SNL_RES40.mdb "$src/sql/snl_res40.sql"
