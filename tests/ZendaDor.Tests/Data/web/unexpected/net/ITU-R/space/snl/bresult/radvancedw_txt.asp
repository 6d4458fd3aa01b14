ntc_id,tgt_ntc_id
