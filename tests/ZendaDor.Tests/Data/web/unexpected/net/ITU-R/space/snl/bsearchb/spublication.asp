<html><body><p>Last update: IFIC 2987</p></body></html>
