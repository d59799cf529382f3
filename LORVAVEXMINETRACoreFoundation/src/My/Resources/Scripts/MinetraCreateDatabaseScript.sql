-- The central DbMinetra database (CONFIG_CORP.DbMinetraConnectionString): the project registry, the licence's super
-- users and project permissions, and the corporate users, groups and positions EVRERA uses when CONFIG_CORP names a
-- DbMinetra server. One batch.

-- CHK_NET DataLayer CLS_Project: the connection fields are kept AES-encrypted.
CREATE TABLE [Project] (
    Id                int IDENTITY(1,1) PRIMARY KEY,
    ConfigurationName nvarchar(200) NULL,
    ProjectKey        nvarchar(100) NULL,
    CreationDate      datetime NULL,
    EbookServer       nvarchar(max) NULL,
    EbookUser         nvarchar(max) NULL,
    EbookPassword     nvarchar(max) NULL,
    EbookDatabase     nvarchar(max) NULL,
    PassServer        nvarchar(max) NULL,
    PassUser          nvarchar(max) NULL,
    PassPassword      nvarchar(max) NULL,
    PassDatabase      nvarchar(max) NULL,
    WelraviaServer    nvarchar(max) NULL,
    WelraviaUser      nvarchar(max) NULL,
    WelraviaPassword  nvarchar(max) NULL,
    WelraviaDatabase  nvarchar(max) NULL,
    MinetraServer     nvarchar(max) NULL,
    MinetraUser       nvarchar(max) NULL,
    MinetraPassword   nvarchar(max) NULL,
    MinetraDatabase   nvarchar(max) NULL,
    LicenseSerial     nvarchar(100) NULL,
    LicenseObjectId   nvarchar(100) NULL,
    Exe_Version       nvarchar(50) NULL,
    Consecutivo       int NULL
);

-- ABCP DataLayer CLS_SuperUser (status A active, I inactive, D deleted) and CLS_RelGroupUser.
CREATE TABLE super_user (
    id             int IDENTITY(1,1) PRIMARY KEY,
    initials       nvarchar(20) NOT NULL,
    name           nvarchar(100) NULL,
    login          nvarchar(50) NULL,
    password       nvarchar(100) NULL,
    position_id    int NULL,
    level          int NULL,
    initial_day    smallint NULL,
    final_day      smallint NULL,
    initial_hour   datetime NULL,
    final_hour     datetime NULL,
    days           nvarchar(50) NULL,
    email          nvarchar(100) NULL,
    code           nvarchar(50) NULL,
    chief_id       int NULL,
    use_mail       int NULL,
    telefono       nvarchar(50) NULL,
    status         char(1) NULL,
    license_serial nvarchar(50) NULL
);
CREATE TABLE ABCP_RelGroupUser (
    Id         int IDENTITY(1,1) PRIMARY KEY,
    CreateDate datetime NULL,
    CreateUser int NULL,
    GroupId    int NULL,
    Status     int NULL,
    UserId     int NULL,
    License    nvarchar(50) NULL
);

-- ABCP DataLayer CLS_ProjectPermitGroup
CREATE TABLE ProjectsGroupPermits (
    GroupIdentifier nvarchar(50) NOT NULL,
    Permiso         nvarchar(50) NOT NULL,
    Habilitado      bit NULL
);
CREATE TABLE Permissions (
    Project_Id bigint NOT NULL,
    Permiso    nvarchar(50) NOT NULL,
    Habilitado bit NULL
);

-- EVRERA Classes/CLS_USUARIO (*DbMinetra, ImportToDbMinetra; CLS_TABLE_MINETRA_USERS_SCHEME), Corp DataLayer SqlUser.
CREATE TABLE USERS (
    Id                 int IDENTITY(1,1) PRIMARY KEY,
    Iniciales          nvarchar(10) NOT NULL,
    Name               nvarchar(100) NOT NULL,
    Login              nvarchar(50) NOT NULL,
    Password           nvarchar(100) NOT NULL,
    Email              nvarchar(100) NULL,
    Position           nvarchar(20) NULL,
    PUESTO             int NOT NULL DEFAULT 0,
    Level              int NOT NULL DEFAULT 99,
    IsAdmin            bit NOT NULL DEFAULT 0,
    Es_Administrador   int NOT NULL DEFAULT 0,
    DayOne             int NOT NULL DEFAULT 1,
    DayFree            int NOT NULL DEFAULT 31,
    Days               nvarchar(7) NOT NULL DEFAULT 'XXXXXXX',
    TimeIni            nvarchar(8) NOT NULL DEFAULT '00:00',
    TimeEnd            nvarchar(8) NOT NULL DEFAULT '23:59',
    EmployeeNum        nvarchar(20) NULL,
    BossUserInitials   nvarchar(10) NULL,
    UseEmail           int NOT NULL DEFAULT 0,
    Telephone          nvarchar(30) NULL,
    License            nvarchar(50) NULL,
    DAY_OFF_LAST_GROUP int NULL,
    LastDayGroup       int NULL,
    LastHoraIni        nvarchar(8) NULL,
    LastHoraFin        nvarchar(8) NULL,
    DiasLibres         nvarchar(7) NULL
);
CREATE TABLE GRUPO (
    ID_GRUPO       int IDENTITY(1,1) PRIMARY KEY,
    Code           nvarchar(20) NOT NULL,
    LevelGroup     int NOT NULL DEFAULT 99,
    FirstDayGroup  int NOT NULL DEFAULT 1,
    DayEnd         int NOT NULL DEFAULT 31,
    HoraFinGroup   nvarchar(8) NOT NULL DEFAULT '00:00',
    HoraIniGroup   nvarchar(8) NOT NULL DEFAULT '23:59',
    LastDiasLibres nvarchar(7) NOT NULL DEFAULT 'XXXXXXX'
);
CREATE TABLE USERS_DETAIL (
    Id                      int IDENTITY(1,1) PRIMARY KEY,
    UserInitials            nvarchar(10) NOT NULL,
    GroupDetailCode         nvarchar(20) NOT NULL,
    GroupDetailInitials     nvarchar(10) NULL,
    UsersDetailBossInitials nvarchar(10) NULL,
    DateStart               datetime NULL,
    EmployeeNum             nvarchar(20) NULL,
    License                 nvarchar(50) NULL
);
-- EVRERA Classes/CLS_GROUP (SaveInDbMinetra, GetAllGroupsDbMinetra), Corp GroupSql
CREATE TABLE grupos (
    Id             int IDENTITY(1,1) PRIMARY KEY,
    Clave          nvarchar(20) NOT NULL,
    Descripcion    nvarchar(100) NOT NULL,
    Nivel          int NULL,
    DiasInicial    int NULL,
    DiasFinal      int NULL,
    Dias           nvarchar(7) NULL,
    HoraInicial    nvarchar(8) NULL,
    HoraFinal      nvarchar(8) NULL,
    CreateDate     datetime NOT NULL DEFAULT GETDATE(),
    OrganizationId int NULL,
    ProjectId      int NULL,
    License        nvarchar(50) NULL
);
-- EVRERA Classes/CLS_PUESTO on DbMinetra
CREATE TABLE SITI_PUESTOS (
    ID          int IDENTITY(1,1) PRIMARY KEY,
    CLAVE       nvarchar(20) NOT NULL,
    DESCRIPCION nvarchar(100) NOT NULL,
    NIVEL       int NULL,
    DIAINI      int NULL,
    DIAFIN      int NULL,
    DIAS        nvarchar(7) NULL,
    HORAINI     nvarchar(8) NULL,
    HORAFIN     nvarchar(8) NULL,
    LICENSE     nvarchar(50) NULL,
    ESTATUS     int NOT NULL DEFAULT 1
);
CREATE TABLE SITI_PERSONAS (
    ID        int IDENTITY(1,1) PRIMARY KEY,
    ID_PUESTO int NOT NULL DEFAULT 0,
    ESTATUS   int NOT NULL DEFAULT 1
);
-- EVRERA Classes/CLS_USUARIO.GetAllUsuarioDbMinetra reads the imported users as USUARIO.
CREATE TABLE USUARIO (
    ID                 int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    INICIALES          nvarchar(10)  NOT NULL,
    NOMBRE             nvarchar(100) NOT NULL,
    LOGIN              nvarchar(50)  NOT NULL,
    PASSWORD           nvarchar(100) NOT NULL,
    EMAIL              nvarchar(100) NULL,
    PUESTO             int NOT NULL DEFAULT 0,
    PUESTOSID          nvarchar(20)  NULL,
    NIVEL              int NOT NULL DEFAULT 99,
    Es_Administrador   int NOT NULL DEFAULT 0,
    DIAINI             int NOT NULL DEFAULT 1,
    DIAFIN             int NOT NULL DEFAULT 31,
    DIAS               nvarchar(7)   NOT NULL DEFAULT 'XXXXXXX',
    HORAINI            nvarchar(8)   NOT NULL DEFAULT '00:00',
    HORAFIN            nvarchar(8)   NOT NULL DEFAULT '23:59',
    CODIGO             nvarchar(20)  NULL,
    IdJefe             int NOT NULL DEFAULT 0,
    UseEmail           int NOT NULL DEFAULT 0,
    ADUserGUID         nvarchar(100) NULL,
    DayOne             int NULL,
    DAY_OFF_LAST_GROUP int NULL,
    LastHoraIni        nvarchar(8) NULL,
    LastHoraFin        nvarchar(8) NULL,
    DiasLibres         nvarchar(7) NULL
);
-- EVRERA Classes/CLS_DBMINETRA.SaveRelationImport
CREATE TABLE Relation (
    Id        int IDENTITY(1,1) PRIMARY KEY,
    Initials  nvarchar(10) NOT NULL,
    AdminId   int NOT NULL,
    BranchId  int NOT NULL,
    RemoteId  int NOT NULL,
    ProjectId int NOT NULL,
    License   nvarchar(50) NULL
);
