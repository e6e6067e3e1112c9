-- A small old-format Jezici.sqlite.
CREATE TABLE Jezici (ID INTEGER PRIMARY KEY, Naziv TEXT);
CREATE TABLE Rijeci (ID INTEGER PRIMARY KEY, IDJezik INTEGER, Sta TEXT, Vrijednost TEXT);
INSERT INTO Jezici VALUES (1,'Hrvatski'),(2,'English');
