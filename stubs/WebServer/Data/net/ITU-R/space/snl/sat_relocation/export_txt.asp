Satellite name,Adm,Org,Long. nom.,Date in position,Provision,Relocation,Previous long. nom.,Previous satellite name,Date relocated,Remarks
ZEN-SAT-7E,F,,7,01.06.2020,Res.40,No,,,,
ZEN-SAT-13E,D/EUT,,13,15.03.2021,Res.40,Yes,10,ZEN-SAT-10E, LOT 2,01.03.2021,
