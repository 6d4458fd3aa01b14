-- Empty SNL Part-C database (Database/SNLPartC.vb, Create): the tables its Create makes, the field source of SNL_C.schema.txt.
CREATE TABLE [publication] ([id] Integer,[ntc_id] Integer,[wic_no] Integer,[d_wic] DATETIME,[adm] TEXT(3),[ntwk_org] TEXT(3),[sat_name] TEXT(50),[long_nom] Double,[stn_name] TEXT(50),[latitude] Double,[longitude] Double,[d_rcv] DATETIME,[act_code] TEXT(1),[region] TEXT(50),[num_planes] Integer,[ref_body] TEXT(50),[provision] TEXT(50),[type] TEXT(50),[url] TEXT(128));
CREATE TABLE [files] ([id] Integer,[pub_id] Integer,[doc_type] TEXT(50),[file_name] TEXT(128),[url] TEXT(128),[file_size] TEXT(50));
CREATE TABLE [freq] ([id] Integer,[pub_id] Integer,[emi_rcp] TEXT(1),[freq_min] Double,[freq_max] Double);
