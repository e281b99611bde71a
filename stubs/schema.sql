-- Stand-in for SQL Server's SHARKNET2 database: the tables the two programs read, for SQLite
-- (stubs/SqlClient.vb and stubs/SqlClient.cs hand the programs' SQL on to the file made from this script).
-- Dates are ISO text 'yyyy-MM-dd HH:mm:ss.fff'; columns declared DATETIME come back as DateTime.
CREATE TABLE IF NOT EXISTS Units (
    UnitNr      INT PRIMARY KEY,
    UnitType    INT NOT NULL,
    UnitName    NVARCHAR(50),
    Description NVARCHAR(100),
    ComPort     INT
);

CREATE TABLE IF NOT EXISTS Metal (
    ID             INTEGER PRIMARY KEY AUTOINCREMENT,
    DateTime       DATETIME NOT NULL,
    UnitNr         INT NOT NULL,
    Amplitude      INT,
    Phase          FLOAT,
    MetalPos       INT,
    MetalCounter   INT,
    SetID          INT,
    ProductCounter INT,
    BoardID        INT,
    BatchNr        INT
);
CREATE INDEX IF NOT EXISTS Metal_UnitNr ON Metal (UnitNr, ID);

CREATE TABLE IF NOT EXISTS AnalysisDataFiles (
    ID             INTEGER PRIMARY KEY AUTOINCREMENT,
    UnitNr         INT NOT NULL,
    DateTimeStart  DATETIME NOT NULL,
    DateTimeEnd    DATETIME NOT NULL,
    FileName       NVARCHAR(260) NOT NULL,
    Classification INT,
    Comment        NVARCHAR(500)
);

-- A parameter set (SetID, as in Metal.SetID) maps to the set (MapID) whose rows Parameter holds.
CREATE TABLE IF NOT EXISTS ParaUpdate (
    SetID INT PRIMARY KEY,
    MapID INT NOT NULL
);

CREATE TABLE IF NOT EXISTS Parameter (
    SetID       INT NOT NULL,
    ParaIndex   INT NOT NULL,
    ParaValue   INT,
    ValueString NVARCHAR(100),
    PRIMARY KEY (SetID, ParaIndex)
);
