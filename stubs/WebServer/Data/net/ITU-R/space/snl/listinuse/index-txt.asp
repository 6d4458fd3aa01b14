Notice ID,Satellite name,Adm,Org,long_nom,Date of bringing into use,Status,Expiry date for bringing into use,Provision
119520101,ZEN-SAT-7E,F,,7,01.06.2020,C,14.03.2026,11.44
119520102,ORBITA-NG,USA,,N-GSO,15.09.2021,C,02.05.2026,11.44
119520110,ZEN-SAT-13E,D,EUT,13,,P,21.06.2025,11.44
