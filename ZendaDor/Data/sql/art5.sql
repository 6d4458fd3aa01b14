-- Article 5 (Table of Frequency Allocations) database, sample bands: one row per band, region and allocation.
CREATE TABLE art5 (id Integer, freq_min Double, freq_max Double, region TEXT(10), service TEXT(80), f_primary YESNO, footnotes MEMO);
INSERT INTO art5 VALUES (1,3400,4200,'R1','FIXED-SATELLITE (space-to-Earth)',1,'5.430A');
INSERT INTO art5 VALUES (2,3700,4200,'R2','FIXED-SATELLITE (space-to-Earth)',1,NULL);
INSERT INTO art5 VALUES (3,10700,11700,'R1','FIXED-SATELLITE (space-to-Earth)',1,'5.441 5.484A');
INSERT INTO art5 VALUES (4,11700,12500,'R1','BROADCASTING-SATELLITE',1,'5.492');
INSERT INTO art5 VALUES (5,13750,14500,'ALL','FIXED-SATELLITE (Earth-to-space)',1,'5.484A');
INSERT INTO art5 VALUES (6,27500,29100,'ALL','FIXED-SATELLITE (Earth-to-space)',1,'5.484A 5.516B');
