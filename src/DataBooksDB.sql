-- Schema of the book database. The build turns it into DataBooksDB.mdb and TemplateDataBooksDB.mdb,
-- SQLite files under the names that the program copies (see stubs/OleDb.vb). Text compares
-- without regard to case, as in Jet.
CREATE TABLE Monnaie (
    Seq INT,
    COL_TYPE VARCHAR(50) COLLATE NOCASE,
    Pays VARCHAR(200) COLLATE NOCASE,
    Devises VARCHAR(200) COLLATE NOCASE,
    [Valeur estimée] VARCHAR(50) COLLATE NOCASE,
    Matière VARCHAR(200) COLLATE NOCASE,
    Epoque VARCHAR(50) COLLATE NOCASE,
    Notes MEMO COLLATE NOCASE,
    Avers BLOB,
    NbTirage VARCHAR(200) COLLATE NOCASE,
    Qtite INT,
    Diametre VARCHAR(50) COLLATE NOCASE,
    Poid VARCHAR(255) COLLATE NOCASE,
    Page INT,
    Rangee INT,
    [Position] INT,
    Possession INT DEFAULT 0,
    Categorie VARCHAR(200) COLLATE NOCASE,
    DateAcquisition DATETIME,
    Particularite VARCHAR(200) COLLATE NOCASE,
    Etat VARCHAR(200) COLLATE NOCASE,
    Percee INT DEFAULT 0,
    Graveur VARCHAR(50) COLLATE NOCASE,
    Perso TEXT COLLATE NOCASE,
    Classeur VARCHAR(50) COLLATE NOCASE,
    CommPerso MEMO COLLATE NOCASE,
    Aacheter INT DEFAULT 0,
    Prété INT DEFAULT 0,
    PrétéLe DATETIME,
    Année VARCHAR(50) COLLATE NOCASE,
    Num1 INT
);
CREATE TABLE Pays (Pays VARCHAR(200) COLLATE NOCASE);
CREATE TABLE Devises (Devises VARCHAR(200) COLLATE NOCASE);
CREATE TABLE Matière (Matière VARCHAR(200) COLLATE NOCASE);
CREATE TABLE Couleur (Couleur VARCHAR(200) COLLATE NOCASE);
CREATE TABLE Categorie (Categorie VARCHAR(200) COLLATE NOCASE);
CREATE TABLE Etat (Etat VARCHAR(200) COLLATE NOCASE);
CREATE TABLE Sequence (Seq INT, COL_TYPE VARCHAR(50) COLLATE NOCASE, Commentaire VARCHAR(50) COLLATE NOCASE);
