Notice ID,Satellite name,Adm,Org,long_nom,Date of receipt of the notice,Date of bringing into use,Status,Expiry date for bringing into use,Publication,Provision
119520104,ISLAND-BSS,G,,-30,11.01.2019,20.02.2021,C,11.01.2027,AP30/E/44,A30B#8.1
119520120,PLAN-SAT-2,B,,-45,03.03.2018,,P,03.03.2026,AP30B/A6A/12,5.1.2
