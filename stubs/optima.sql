-- Stand-in for the ERP's database: the documents and the files stored with them, as the program reads them.
CREATE SCHEMA cdn;

CREATE TABLE cdn.DokNag (
    DoN_DoNID serial PRIMARY KEY,
    DoN_NumerPelny varchar(256) NOT NULL DEFAULT '',
    DoN_DataDok date NOT NULL
);

CREATE TABLE cdn.DokNagPliki (
    DnP_DnPID serial PRIMARY KEY,
    DnP_DoNID integer NOT NULL REFERENCES cdn.DokNag ON DELETE CASCADE,
    DnP_NazwaPliku varchar(1024) NOT NULL DEFAULT '',
    DnP_LocalFileName varchar(1024) NOT NULL DEFAULT '',
    DnP_Sciezka varchar(1024) NOT NULL DEFAULT '',
    DnP_FileMode integer NOT NULL DEFAULT 0,
    DnP_WBazie integer NOT NULL DEFAULT 1,
    DnP_Archiwalny integer NOT NULL DEFAULT 0,
    DnP_Wersja integer NOT NULL DEFAULT 1,
    DnP_TS_Zal timestamptz,
    DnP_Dane bytea
);
