-- Schema of the verifier's report database (stand-in for its Access file): the two tables and
-- the columns that modmdb reads. stubs/run creates the database at App.ini's I9500Mdb from it.
CREATE TABLE Reports (
    ReportID INTEGER PRIMARY KEY,
    GmtTime DATETIME,
    LclTime DATETIME,
    OverallGrade TEXT,
    DecodedText TEXT
);
CREATE TABLE ReportData (
    ReportID INTEGER,
    Category INTEGER,
    Sequence INTEGER,
    ParameterName TEXT,
    ParameterValue TEXT
);
