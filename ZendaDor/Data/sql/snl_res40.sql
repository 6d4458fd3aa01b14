-- Empty SNL Resolution 40 database (Database/SNLRes40.vb, Create): the tables its Create makes, the field source of SNL_RES40.schema.txt.
CREATE TABLE [res40] ([sat_name] TEXT(50),[adm] TEXT(3),[ntwk_org] TEXT(3),[long_nom] Double,[d_in_pos] DATETIME,[prov] TEXT(50),[relocation] YESNO,[long_nom_prev] Double,[sat_name_prev] TEXT(128),[d_relocated] DATETIME);
