-- Application catalogue: the project links the navigator shows, and the module entries of the
-- PlugIns options panel. The start makes the catalogue file from this text when it is absent.
CREATE TABLE Projects (
    ID TEXT PRIMARY KEY,
    AppModule TEXT,
    NetProvider TEXT,
    DataStoreConnectionString TEXT,
    ErrorCheckingModule TEXT
);
CREATE TABLE Modules (
    ID TEXT PRIMARY KEY,
    Name TEXT,
    Description TEXT,
    EntryPoint TEXT
);
