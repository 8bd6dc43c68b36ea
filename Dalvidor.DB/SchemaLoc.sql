-- Tables of the local SQLite file (ConnectionStringLoc). AccessoDatiLoc applies this file, beside
-- settings.xml, when it first opens the file in a process: a new file gets its tables.
CREATE TABLE IF NOT EXISTS Log_Eventi (
    DataOra datetime,
    Descrizione nvarchar(4000),
    Utente nvarchar(100),
    Tipo nvarchar(50),
    Applicazione nvarchar(100),
    isDebug bit
);

CREATE TABLE IF NOT EXISTS Log_Accessi (
    AccessoID uniqueidentifier,
    UserAgent nvarchar(500),
    UserHostAddress nvarchar(100),
    Utente nvarchar(100),
    DateIn datetime,
    DateOut datetime
);

CREATE TABLE IF NOT EXISTS Server_Configuration (
    Server_ID INTEGER PRIMARY KEY,
    Nome nvarchar(100)
);

-- A client's server: the web server at SERVER_IP:HTTP_PORT (AccessoDatiHTTP, RecordiaHTTP). A file
-- that has them already fails these two, which AccessoDatiLoc skips.
ALTER TABLE Server_Configuration ADD COLUMN SERVER_IP nvarchar(100);
ALTER TABLE Server_Configuration ADD COLUMN HTTP_PORT int;
