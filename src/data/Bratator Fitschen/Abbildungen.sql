-- Plates of the identification pictures: picture numbers xBild to yBild are on plate ID.
CREATE TABLE Abb (ID INT, xBild INT, yBild INT, Name TEXT);
INSERT INTO Abb VALUES (1, 1, 10, 'Tafel 1: Blattformen'), (2, 11, 20, 'Tafel 2: Blütenstände');
