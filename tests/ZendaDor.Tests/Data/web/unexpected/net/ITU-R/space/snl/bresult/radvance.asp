<html><body><p>The search service is under maintenance.</p></body></html>
