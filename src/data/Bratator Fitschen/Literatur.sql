CREATE TABLE Literatur (ID INT, Titel TEXT);
INSERT INTO Literatur VALUES (1, 'Beispiel-Flora des Gebiets, Band 1.');
