Notice ID,Satellite name,Adm,Org,long_nom,Status,Type,Date of receipt,Date of suspension,Date limit,Date of resumption,Provision
119520130,ZEN-SAT-21E,F,,21,S,N,10.10.2017,01.02.2021,01.02.2024,,11.49
119520131,ORBITA-LEO,USA,,N-GSO,R,N,05.05.2016,12.12.2019,12.12.2022,30.06.2022,11.49
