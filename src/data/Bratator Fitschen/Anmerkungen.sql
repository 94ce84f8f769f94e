CREATE TABLE Anmerkung (ID INT, Anmerkung TEXT);
INSERT INTO Anmerkung VALUES (1, 'Die Angaben zur Verbreitung beziehen sich auf das Gebiet der Flora.');
