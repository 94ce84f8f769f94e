-- Sample flora written for SELTEVIO. THISHIRARCHIE: 5 family, 7 genus, 8 species; rows stand in
-- the order of the plant system, so a genus belongs to the nearest family before it.
CREATE TABLE Stamm_Pflanzensystem_BratatorFitschen (ID INT, THISHIRARCHIE INT, LATNAME TEXT, AUTOR TEXT,
  DEUTSCHNAME TEXT, THISBESCHREIBUNG TEXT, MERKMALEVEGETATIV TEXT, MERKMALE TEXT, Blütenformel TEXT,
  FruchtSame TEXT, Namenserklärung TEXT, BiologieBlütenökologie TEXT, AusbreitungText TEXT, Vorkommen TEXT,
  Kulturpflanze TEXT, Inhaltsstoffe TEXT, Mythologie TEXT, Sonstiges TEXT, Höhe TEXT, Chromosomenzahl TEXT,
  BlütezeitenText TEXT, Zeigerart TEXT, Soziologie TEXT, HäufigkeitText TEXT, VerbreitungText TEXT,
  LebensformText TEXT, ZeigerwerteText TEXT, SchutzText TEXT, MerkmaleWinter TEXT,
  BildName TEXT, BildFundort TEXT, BildDatum TEXT, BildName2 TEXT, BildFundort2 TEXT, BildDatum2 TEXT,
  BildName3 TEXT, BildFundort3 TEXT, BildDatum3 TEXT);
INSERT INTO Stamm_Pflanzensystem_BratatorFitschen (ID, THISHIRARCHIE, LATNAME, AUTOR, DEUTSCHNAME, THISBESCHREIBUNG) VALUES
 (1, 5, 'Asteraceae', 'Bercht. & J. Presl', 'Korbblütler', 'Blüten in Körbchen, von Hüllblättern umgeben'),
 (10, 5, 'Rosaceae', 'Juss.', 'Rosengewächse', 'Blüten meist fünfzählig mit Blütenbecher');
INSERT INTO Stamm_Pflanzensystem_BratatorFitschen (ID, THISHIRARCHIE, LATNAME, AUTOR, DEUTSCHNAME, THISBESCHREIBUNG, Blütenformel, FruchtSame, Namenserklärung, Vorkommen) VALUES
 (2, 7, 'Bellis', 'L.', 'Gänseblümchen', 'Kleine Rosettenpflanzen mit einzelnen Körbchen', '*K0 C(5) A(5) G(2)', 'Achänen ohne Pappus', 'Von lateinisch bellus, hübsch', 'Rasen und Weiden'),
 (4, 7, 'Taraxacum', 'F. H. Wigg.', 'Löwenzahn', 'Milchsaft führende Rosettenpflanzen', '*K0 C(5) A(5) G(2)', 'Achänen mit geschnäbeltem Pappus', 'Aus dem Arabischen', 'Wiesen und Wegränder'),
 (6, 7, 'Arnica', 'L.', 'Arnika', 'Ausdauernde Kräuter mit gegenständigen Blättern', '*K0 C(5) A(5) G(2)', 'Achänen mit Pappus', 'Herkunft unsicher', 'Magerrasen'),
 (11, 7, 'Rosa', 'L.', 'Rose', 'Stachelige Sträucher mit Fiederblättern', '*K5 C5 A∞ G∞', 'Hagebutte mit Nüsschen', 'Lateinischer Name der Rose', 'Gebüsche und Waldränder'),
 (14, 7, 'Potentilla', 'L.', 'Fingerkraut', 'Kräuter mit gefingerten Blättern', '*K5 C5 A∞ G∞', 'Nüsschen', 'Von lateinisch potens, mächtig', 'Wiesen und Heiden');
INSERT INTO Stamm_Pflanzensystem_BratatorFitschen VALUES
 (3, 8, 'Bellis perennis', 'L.', 'Gänseblümchen', 'Blätter in grundständiger Rosette, spatelförmig', 'Stängel blattlos, einköpfig', 'Zungenblüten weiß, oft rot überlaufen', '*K0 C(5) A(5) G(2)', 'Achänen 1-2 mm, ohne Pappus', 'Ausdauerndes Blümchen', 'Insektenbestäubung', 'Verbreitung durch Tritt', 'Rasen, Weiden und Wegränder', 'Zierpflanze in gefüllten Sorten', 'Saponine', 'Der Maria geweiht', 'Blüht fast das ganze Jahr', '5-15 cm', '2n = 18', 'Hauptblüte im Frühjahr', 'Nährstoffzeiger', 'Cynosurion', 'Sehr häufig', 'Im ganzen Gebiet', 'Halbrosettenpflanze', 'Frischezeiger', '', 'Rosette wintergrün',
  'bellis_perennis_1.jpg', 'Zürich', '2001-04-12', 'bellis_perennis_2.jpg', 'Basel', '', 'bellis_perennis_3.jpg', '', ''),
 (5, 8, 'Taraxacum officinale', 'F. H. Wigg.', 'Wiesen-Löwenzahn', 'Blätter schrotsägeförmig in Rosette', 'Stängel hohl mit Milchsaft', 'Körbchen goldgelb', '*K0 C(5) A(5) G(2)', 'Achänen mit Schirmchen', 'Officinale: in der Apotheke verwendet', 'Insekten und Apomixis', 'Windverbreitung', 'Fettwiesen und Wegränder', 'Salat und Kaffee-Ersatz', 'Bitterstoffe', '', '', '10-50 cm', '2n = 24', '', 'Stickstoffzeiger', 'Arrhenatherion', 'Gemein', 'Im ganzen Gebiet', 'Rosettenpflanze', '', '', '',
  'taraxacum_officinale_1.jpg', 'Bern', '2002-05-01', 'taraxacum_officinale_2.jpg', '', '', '', '', ''),
 (7, 8, 'Arnica montana', 'L.', 'Berg-Arnika', 'Grundblätter in Rosette, eiförmig', 'Stängelblätter gegenständig', 'Körbchen dottergelb, duftend', '*K0 C(5) A(5) G(2)', 'Achänen mit Pappus', 'Montana: in den Bergen', 'Insektenbestäubung', 'Windverbreitung', 'Magerrasen und Heiden', 'Heilpflanze', 'Helenalin', 'Gegen Blitz und Hagel', '', '20-60 cm', '2n = 38', '', 'Säurezeiger', 'Nardion', 'Selten', 'Vor allem in den Gebirgen', 'Rosettenpflanze', '', 'Geschützt', '',
  'arnica_montana_1.jpg', 'Schwarzwald', '2003-07-02', '', '', '', '', '', ''),
 (12, 8, 'Rosa canina', 'L.', 'Hunds-Rose', 'Strauch mit gebogenen Stacheln', 'Blättchen kahl, gesägt', 'Blüten rosa oder weiß', '*K5 C5 A∞ G∞', 'Hagebutte scharlachrot', 'Canina: Hunds-', 'Insektenbestäubung', 'Vogelverbreitung', 'Hecken und Waldränder', 'Unterlage für Gartenrosen', 'Vitamin C', '', '', '1-3 m', '2n = 35', '', '', 'Berberidion', 'Häufig', 'Im ganzen Gebiet', 'Strauch', '', '', 'Hagebutten bleiben im Winter',
  'rosa_canina_1.jpg', 'Jura', '2001-06-15', '', '', '', '', '', ''),
 (13, 8, 'Rosa arvensis', 'Huds.', 'Kriechende Rose', 'Kriechender Strauch mit grünen Zweigen', 'Stacheln klein, hakig', 'Blüten weiß, Griffel zu einer Säule verwachsen', '*K5 C5 A∞ G∞', 'Hagebutte kugelig', 'Arvensis: auf Äckern', 'Insektenbestäubung', 'Vogelverbreitung', 'Laubwälder', '', '', '', '', '0,5-2 m', '2n = 14', '', 'Schattenzeiger', 'Fagion', 'Zerstreut', 'Vor allem im Westen', 'Strauch', '', '', '',
  'rosa_arvensis_1.jpg', 'Aargau', '2004-06-20', 'rosa_arvensis_2.jpg', 'Aargau', '2004-06-21', '', '', ''),
 (15, 8, 'Potentilla erecta', '(L.) Räusch.', 'Blutwurz', 'Wurzelstock innen rot', 'Stängelblätter dreizählig', 'Blüten gelb, meist vierzählig', '*K4 C4 A∞ G∞', 'Nüsschen', 'Erecta: aufrecht', 'Insektenbestäubung', 'Ameisenverbreitung', 'Magerrasen und Moore', 'Heilpflanze', 'Gerbstoffe', '', '', '10-30 cm', '2n = 28', '', 'Magerkeitszeiger', 'Nardion', 'Verbreitet', 'Im ganzen Gebiet', 'Staude', '', '', '',
  'potentilla_erecta_1.jpg', '', '', '', '', '', '', '', '');


CREATE TABLE Basis_Arealbildung (ArealbildungID INT, Arealbildung TEXT);
INSERT INTO Basis_Arealbildung VALUES (1, 'europäisch'), (2, 'eurasiatisch'), (3, 'submediterran');
CREATE TABLE Basis_Ausbreitung (AusbreitungID INT, Ausbreitung TEXT);
INSERT INTO Basis_Ausbreitung VALUES (1, 'Windausbreitung'), (2, 'Tierausbreitung'), (3, 'Selbstausbreitung');
CREATE TABLE Basis_Autoren (AutorenID INT, Autor TEXT);
INSERT INTO Basis_Autoren VALUES (1, 'L.'), (2, 'Huds.');
CREATE TABLE Basis_Blütezeiten (BlütezeitenID INT, BKurz TEXT, Blütezeit TEXT);
INSERT INTO Basis_Blütezeiten VALUES (1, 'III', 'März'), (2, 'IV', 'April'), (3, 'V', 'Mai'), (4, 'VI', 'Juni'), (5, 'VII', 'Juli'), (6, 'VIII', 'August');
CREATE TABLE Basis_Häufigkeiten (HäufigkeitenID INT, Häufigkeiten TEXT);
INSERT INTO Basis_Häufigkeiten VALUES (1, 'gemein'), (2, 'verbreitet'), (3, 'zerstreut'), (4, 'selten'), (20, 'sehr selten');
CREATE TABLE Basis_Lebensformen (LebensformenID INT, Lebensformen TEXT);
INSERT INTO Basis_Lebensformen VALUES (1, 'Hemikryptophyt'), (2, 'Nanophanerophyt'), (3, 'Geophyt');
CREATE TABLE Basis_Schutz (SchutzID INT, Schutz TEXT);
INSERT INTO Basis_Schutz VALUES (1, 'Bundesartenschutzverordnung'), (2, 'Rote Liste');
CREATE TABLE Basis_Schutz_Grad (GradID INT, Grad TEXT);
INSERT INTO Basis_Schutz_Grad VALUES (1, 'besonders geschützt'), (2, 'gefährdet');
CREATE TABLE Basis_Verbreitung (VerbreitungID INT, Verbreitung TEXT, PARA1 TEXT);
INSERT INTO Basis_Verbreitung VALUES (1, 'Bayern', 'Ba'), (2, 'Schweiz', 'CH');
CREATE TABLE Basis_Zeigerwerte (ZeigerwerteID INT, Zeigerwert TEXT);
INSERT INTO Basis_Zeigerwerte VALUES (1, 'Licht'), (2, 'Feuchte'), (3, 'Stickstoff');
CREATE TABLE Basis_Zeigerwerte_Wertigkeiten (ZeigerwerteID INT, Wertigkeit INT, Text TEXT);
INSERT INTO Basis_Zeigerwerte_Wertigkeiten VALUES (0, 1, 'ohne Angabe'), (1, 7, 'Halblichtpflanze'), (1, 8, 'Lichtpflanze'),
 (2, 5, 'Frischezeiger'), (3, 4, 'mäßig stickstoffarm'), (3, 8, 'stickstoffreich');

CREATE TABLE Stamm_Pflanzensystem_Arealbildung (ArtID INT, Arealbildung INT, Text TEXT);
INSERT INTO Stamm_Pflanzensystem_Arealbildung VALUES (3, 1, 'In Nordamerika eingebürgert'), (7, 1, ''), (12, 2, '');
CREATE TABLE Stamm_Pflanzensystem_Ausbreitung (ArtID INT, Ausbreitung INT);
INSERT INTO Stamm_Pflanzensystem_Ausbreitung VALUES (5, 1), (7, 1), (12, 2), (13, 2);
CREATE TABLE Stamm_Pflanzensystem_Blütezeiten (ArtID INT, Blütezeiten INT);
INSERT INTO Stamm_Pflanzensystem_Blütezeiten VALUES (3, 1), (3, 2), (5, 2), (5, 3), (7, 4), (7, 5), (12, 4), (13, 4), (13, 5), (15, 4), (15, 6);
CREATE TABLE Stamm_Pflanzensystem_DSynonyme (ArtID INT, Text TEXT);
INSERT INTO Stamm_Pflanzensystem_DSynonyme VALUES (3, 'Maßliebchen'), (5, 'Kuhblume'), (7, 'Bergwohlverleih');
CREATE TABLE Stamm_Pflanzensystem_Häufigkeiten (ArtID INT, Häufigkeiten INT);
INSERT INTO Stamm_Pflanzensystem_Häufigkeiten VALUES (3, 1), (5, 1), (7, 4), (12, 2), (13, 20), (15, 2);
CREATE TABLE Stamm_Pflanzensystem_Lebensformen (ArtID INT, Lebensformen INT);
INSERT INTO Stamm_Pflanzensystem_Lebensformen VALUES (3, 1), (5, 1), (7, 1), (12, 2), (13, 2), (15, 1);
CREATE TABLE Stamm_Pflanzensystem_LSynonyme (ArtID INT, Text TEXT);
INSERT INTO Stamm_Pflanzensystem_LSynonyme VALUES (5, 'Leontodon taraxacum L.'), (15, 'Potentilla tormentilla Neck.'), (11, 'Rhodon Mill.');
CREATE TABLE Stamm_Pflanzensystem_Schutz (ArtID INT, Schutz INT, Grad INT);
INSERT INTO Stamm_Pflanzensystem_Schutz VALUES (7, 1, 1), (7, 2, 2);
CREATE TABLE Stamm_Pflanzensystem_Verbreitung (ArtID INT, Verbreitung INT);
INSERT INTO Stamm_Pflanzensystem_Verbreitung VALUES (3, 1), (3, 2), (7, 1);
CREATE TABLE Stamm_Pflanzensystem_Zeigerwerte (ArtID INT, Zeigerwerte INT, Wertigkeit INT);
INSERT INTO Stamm_Pflanzensystem_Zeigerwerte VALUES (3, 1, 8), (3, 3, 8), (5, 3, 8), (7, 1, 7), (7, 3, 4), (13, 2, 5);
