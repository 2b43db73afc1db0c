-- Schema of a new catalog of the SQL Server stand-in: the asset tables with the columns the
-- applications read and write (IM = assets, DM = small assets). Runs on SQLite.
CREATE TABLE IF NOT EXISTS IM (
    ID INTEGER PRIMARY KEY,
    Cislo NVARCHAR(30),
    SText NVARCHAR(255),
    DatZar DATETIME,
    Kc DECIMAL(19,2),
    KcZust DECIMAL(19,2),
    Pozn2 NVARCHAR(4000)
);
CREATE TABLE IF NOT EXISTS DM (
    ID INTEGER PRIMARY KEY,
    Cislo NVARCHAR(30),
    SText NVARCHAR(255),
    Datum DATETIME,
    Kc DECIMAL(19,2),
    KcJedn DECIMAL(19,2),
    Pocet DECIMAL(19,2),
    RelTpDM INT,
    Pozn2 NVARCHAR(4000)
);
