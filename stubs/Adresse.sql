-- Stand-in for the host's Access file Adresse.mdb: the table Adresse that the import fills, as SQLite
-- schema for the Jet stand-in (OleDb.vb).
CREATE TABLE Adresse (
    ID VARCHAR(20),
    Firma VARCHAR(50),
    Anrede VARCHAR(20),
    VName VARCHAR(40),
    Name VARCHAR(40),
    Strasse VARCHAR(50),
    Land VARCHAR(30),
    Plz VARCHAR(10),
    Ort VARCHAR(40),
    Tel VARCHAR(30),
    Fax VARCHAR(30),
    Mobil VARCHAR(30),
    Email VARCHAR(60),
    Internet VARCHAR(60),
    Bereich VARCHAR(20)
);
