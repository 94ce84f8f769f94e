-- The glossary: Bild is a picture number, whose plate the table Abb of Abbildungen.mdb names.
CREATE TABLE Fachbegriffe (ID INT, Begriff TEXT, Beschreibung TEXT, Bild TEXT);
INSERT INTO Fachbegriffe VALUES
 (1, 'Achäne', 'Schließfrucht der Korbblütler, deren Fruchtwand mit der Samenschale verwachsen ist.', '12'),
 (2, 'Blattrosette', 'Grundständige, dicht gedrängte Blätter, die strahlig vom Stängelgrund abgehen.', '3'),
 (3, 'Blütenbecher', 'Becherförmig vertiefte Blütenachse, auf deren Rand Kelch, Krone und Staubblätter stehen.', '14'),
 (4, 'Körbchen', 'Blütenstand der Korbblütler: viele Einzelblüten auf einem gemeinsamen Boden, von Hüllblättern umgeben.', '11'),
 (5, 'Pappus', 'Haarkranz an der Frucht der Korbblütler, der als Flugorgan dient.', ''),
 (6, 'spatelförmig', 'Blattform: vorn breit gerundet und zum Grund hin keilig verschmälert.', '5');
