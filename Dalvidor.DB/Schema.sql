-- Tables of the SQL Server database, as the managers read and write them (plain T-SQL).
-- The SQL Server stand-in (stubs/SqlServer) applies this file to a new data file.

CREATE TABLE CAMERA_CONFIGURATION (
    CAMERA_ID int IDENTITY(1,1) PRIMARY KEY,
    CAMERA_NAME nvarchar(100),
    MAC nvarchar(300),
    CAMERA_MODEL nvarchar(100),
    SERVER_IP nvarchar(100),
    HTTP_PORT int,
    CHANNEL_NO int,
    USERNAME nvarchar(100),
    PASSWORD nvarchar(100),
    CONTROL_PORT int,
    STREAMING_PORT int,
    PRODUCT_ID nvarchar(100),
    RTSP_PORT int,
    TipoConnessione int,
    Zona_ID int,
    ZoneAssoc bigint,
    AreeAssoc bigint,
    DurataRec int,
    inCiclico bit
);

CREATE TABLE LOG_RECORDING (
    RECORDING_ID uniqueidentifier PRIMARY KEY,
    CAMERA_ID int,
    STARTTIME datetime,
    ENDTIME datetime,
    CREATEDATETIME datetime,
    DELETEDDATETIME datetime,
    FILELOCATION nvarchar(260),
    EVENT_ID int
);

CREATE TABLE Codici (
    ID_Code int IDENTITY(1,1) PRIMARY KEY,
    ShortName nvarchar(50),
    LongName nvarchar(100),
    Codice nvarchar(200),
    Antifurto bit,
    Telecamere bigint,
    TelecamereID nvarchar(1000),
    n int,
    abilitato bit
);

CREATE TABLE EmailSettings (
    ID int PRIMARY KEY,
    Abilitato bit,
    OpzEventi int,
    SMTP_Addr nvarchar(100),
    SMTP_User nvarchar(100),
    SMTP_PSW nvarchar(100),
    SMTP_SSL bit,
    SMTP_Port int,
    Destinatari nvarchar(1000)
);

CREATE TABLE Log_Eventi (
    DataOra datetime,
    Descrizione nvarchar(4000),
    Utente nvarchar(100),
    Tipo nvarchar(50),
    Applicazione nvarchar(100),
    isDebug bit
);

CREATE TABLE Log_Accessi (
    AccessoID uniqueidentifier PRIMARY KEY,
    UserAgent nvarchar(500),
    UserHostAddress nvarchar(100),
    Utente nvarchar(100),
    DateIn datetime,
    DateOut datetime
);

CREATE TABLE Log_Eventi_Centrale (
    LogIdC uniqueidentifier,
    EventoID int,
    ID int,
    Stato int,
    DataOraEv datetime,
    Descrizione nvarchar(4000),
    Utente nvarchar(100)
);

CREATE TABLE Log_Eventi_Altro (
    LogIdC uniqueidentifier,
    EventoID int,
    ID int,
    Stato int,
    DataOraEv datetime,
    Descrizione nvarchar(4000),
    Utente nvarchar(100)
);

CREATE TABLE ProgrOrario (
    Prog_ID int IDENTITY(1,1) PRIMARY KEY,
    CAMERA_ID int,
    OraGiornSett int,
    Tipo int
);

CREATE TABLE ProgrOrarioCombin (
    POCID int IDENTITY(1,1) PRIMARY KEY,
    CAMERA_ID int,
    nCombin int
);

CREATE TABLE ZoneCam (
    pr_id int IDENTITY(1,1) PRIMARY KEY,
    CAMERA_ID int,
    Zona int,
    Preset int,
    Abilitato bit
);

CREATE TABLE StatoSistema (
    StatoID int IDENTITY(1,1) PRIMARY KEY,
    Quad int,
    Cam int,
    OrdineCam nvarchar(1000),
    ciclica bit,
    fullscreen bit
);

CREATE TABLE Ambienti (
    codAmbiente int IDENTITY(1,1) PRIMARY KEY,
    Descrizione nvarchar(100)
);

CREATE TABLE Comandi (
    codComando int IDENTITY(1,1) PRIMARY KEY,
    comDescrizione nvarchar(100),
    Ingresso int,
    Uscita int,
    Ambiente int,
    cmdTipo int,
    Gruppo int,
    R_INT1 int,
    R_INT2 int,
    R_INT3 int
);

CREATE TABLE Uscite (
    codUscita int PRIMARY KEY,
    outDescrizione nvarchar(100),
    Stato int NOT NULL DEFAULT 0,
    Tipo int,
    Durata int
);

CREATE TABLE Ingressi (
    codIngresso int PRIMARY KEY,
    Descrizione nvarchar(100)
);
