-- Pass database of a project (CONFIG.PassConnectionString, CONN_STRING_PASS): users, groups, positions and
-- permissions (EVRERA Classes, ABCP), internal messages, flags, notes, agenda and questions.
-- Run by CHK_NET CLS_Project.CreateProjectDatabase as one batch: views go through EXEC.

-- EVRERA Classes/CLS_USUARIO; passwords as Funciones.Codifica_, hours as "HH:mm", day masks Monday first.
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

-- EVRERA Classes/CLS_GROUP
CREATE TABLE grupos (
    Id          int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Clave       nvarchar(20)  NOT NULL,
    Descripcion nvarchar(100) NOT NULL,
    Nivel       int NULL,
    DiasInicial int NULL,
    DiasFinal   int NULL,
    Dias        nvarchar(7) NULL,
    HoraInicial nvarchar(8) NULL,
    HoraFinal   nvarchar(8) NULL,
    CreateDate  datetime NOT NULL DEFAULT GETDATE()
);

-- The groups of a user: CLS_USUARIO writes (ID_GRUPO, ID_USUARIO, ID_USER) into GRUPO_USER and reads the row back with
-- its group's code, level, days and hours from grupos under CLS_TABLE_USUARIO_SCHEME's names and CLS_GROUP's
-- (HoraFinGroup is the group's first hour, HoraIniGroup its last, as CLS_USUARIO reads them); a group missing from
-- grupos reads as the full schedule. GRUPO_USER is a view of GRUPO_USER_IDS, so its inserts and deletes reach the ids.
CREATE TABLE GRUPO_USER_IDS (
    ID_GRUPO       int NOT NULL,
    ID_USUARIO     int NOT NULL,
    ID_USER        int NULL
);
EXEC(N'CREATE VIEW GRUPO_USER AS SELECT u.ID_GRUPO, u.ID_USUARIO, u.ID_USER,
    ISNULL((SELECT g.Clave FROM grupos g WHERE g.Id = u.ID_GRUPO), N''AD'') AS Code,
    ISNULL((SELECT g.Nivel FROM grupos g WHERE g.Id = u.ID_GRUPO), 99) AS LevelGroup,
    ISNULL((SELECT g.DiasInicial FROM grupos g WHERE g.Id = u.ID_GRUPO), 1) AS FirstDayGroup,
    ISNULL((SELECT g.DiasFinal FROM grupos g WHERE g.Id = u.ID_GRUPO), 31) AS DayEnd,
    ISNULL((SELECT g.HoraInicial FROM grupos g WHERE g.Id = u.ID_GRUPO), N''00:00'') AS HoraFinGroup,
    ISNULL((SELECT g.HoraFinal FROM grupos g WHERE g.Id = u.ID_GRUPO), N''23:59'') AS HoraIniGroup,
    ISNULL((SELECT g.Dias FROM grupos g WHERE g.Id = u.ID_GRUPO), N''XXXXXXX'') AS LastDiasLibres,
    ISNULL((SELECT g.Clave FROM grupos g WHERE g.Id = u.ID_GRUPO), N''AD'') AS Clave,
    ISNULL((SELECT g.Descripcion FROM grupos g WHERE g.Id = u.ID_GRUPO), N'''') AS Descripcion,
    ISNULL((SELECT g.DiasInicial FROM grupos g WHERE g.Id = u.ID_GRUPO), 1) AS DiasInicial,
    ISNULL((SELECT g.DiasFinal FROM grupos g WHERE g.Id = u.ID_GRUPO), 31) AS DiasFinal,
    ISNULL((SELECT g.HoraInicial FROM grupos g WHERE g.Id = u.ID_GRUPO), N''00:00'') AS HoraInicial,
    ISNULL((SELECT g.HoraFinal FROM grupos g WHERE g.Id = u.ID_GRUPO), N''23:59'') AS HoraFinal,
    ISNULL((SELECT g.CreateDate FROM grupos g WHERE g.Id = u.ID_GRUPO), GETDATE()) AS CreateDate
  FROM GRUPO_USER_IDS u');

CREATE TABLE USUARIO_JEFE (
    ID_USUARIO int NOT NULL,
    ID_JEFE    int NOT NULL
);

-- EVRERA Classes/CLS_SISTEMA: CONFIG.CLAVE_SISTEMA selects the row (NR_IDSISTEMA_PARAM) whose permissions are loaded.
CREATE TABLE TB_SISTEMA (
    CO_IDSISTEMA       int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    NO_SISTEMA         nvarchar(100) NOT NULL,
    NR_IDSISTEMA_PARAM nvarchar(50)  NOT NULL,
    ST_ACTIVO          bit NOT NULL DEFAULT 1
);

CREATE TABLE TB_TEMA (
    CO_IDTEMA int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    NO_TEMA   nvarchar(100) NOT NULL,
    ST_ACTIVO bit NOT NULL DEFAULT 1
);

-- EVRERA Classes/CLS_PERMISOS: SISTEMA holds TB_SISTEMA.CO_IDSISTEMA as text.
CREATE TABLE USSISTER (
    ID      int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    NUSEID  int NOT NULL,
    SISTEMA nvarchar(10) NOT NULL,
    PERMISO int NOT NULL
);
CREATE TABLE PERMPUES (
    NUMEROPUESTO int NOT NULL,
    SISTEMA      nvarchar(10) NOT NULL,
    PERMISO      int NOT NULL
);
CREATE TABLE PERMGROUP (
    ID_GROUP int NOT NULL,
    SISTEMA  nvarchar(10) NOT NULL,
    PERMISO  int NOT NULL
);

-- EVRERA Classes/CLS_GROUP (tipo 2 = group)
CREATE TABLE permisos (
    Id       int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    tipo     int NOT NULL,
    id_tabla int NOT NULL,
    Id_Trab  int NULL
);
CREATE TABLE Hijos_Padres (
    Id       int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Id_Hijo  int NOT NULL,
    Id_Padre int NOT NULL
);

-- EVRERA Classes/CLS_PUESTO (ESTATUS 2 = retired)
CREATE TABLE SITI_PUESTOS (
    ID          int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    CLAVE       nvarchar(20)  NOT NULL,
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
    ID        int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ID_PUESTO int NOT NULL DEFAULT 0,
    ESTATUS   int NOT NULL DEFAULT 1
);

-- EVRERA Funciones.CheckNewMessage_/CheckNewBanderas_: Fecha as "dd/MM/yyyy", Hora as "HH:mm:ss".
CREATE TABLE TBL_MENSAJE_SISTEMA (
    Id      int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    nUsrId  int NOT NULL,
    Fecha   nvarchar(10) NULL,
    Hora    nvarchar(8) NULL,
    Mensaje nvarchar(max) NULL,
    tipo    int NULL,
    Equipo  nvarchar(100) NULL,
    Usr_SO  nvarchar(128) NULL
);

-- EVRERA Controls/CLS_MENSAJE: internal messages (alerts) and timed flags.
CREATE TABLE BITACORAS_ALERTAS (
    IdMsg           int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    TipoMsg         nvarchar(50) NULL,
    Status          nvarchar(20) NULL,
    Destino_destino int NULL,
    NombreDestino   nvarchar(100) NULL,
    Fecha           datetime NULL,
    Hora            nvarchar(20) NULL,
    Origen          int NULL,
    Confirmacion    int NULL,
    Linea1          nvarchar(255) NULL,
    Linea2          nvarchar(255) NULL,
    Linea3          nvarchar(255) NULL,
    FechaInicio     datetime NULL,
    FechaFin        datetime NULL
);
CREATE TABLE BITACORAS_BANDERAS (
    IdBandera       int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    IdOrigen        int NULL,
    ClaveControl    nvarchar(100) NULL,
    NombreRef       nvarchar(100) NULL,
    Generador       nvarchar(100) NULL,
    Status          nvarchar(20) NULL,
    Destino_destino int NULL,
    Fecha           datetime NULL,
    Hora            nvarchar(20) NULL,
    Linea1          nvarchar(255) NULL,
    Linea2          nvarchar(255) NULL,
    Linea3          nvarchar(255) NULL,
    FechaInicio     datetime NULL,
    FechaFin        datetime NULL
);

-- EVRERA Forms/Agenda (DataAdapter + CommandBuilder: Cod_Agenda is the key)
CREATE TABLE SGA_Top_Agenda (
    Cod_Agenda              nvarchar(50) NOT NULL PRIMARY KEY,
    Fax_Agenda              nvarchar(50) NULL,
    Telefonos_Agenda        nvarchar(100) NULL,
    Cod_Departamento_Agenda nvarchar(50) NULL,
    Cod_Ciudad_Agenda       nvarchar(100) NULL,
    Celular_Agenda          nvarchar(50) NULL,
    Observacion             nvarchar(500) NULL,
    referencia              nvarchar(100) NULL
);

-- EVRERA Forms/Nota: one note per form and control.
CREATE TABLE SYS_NOTES (
    FORMNAME   nvarchar(128) NOT NULL,
    ID_CONTROL nvarchar(128) NOT NULL,
    NOTE       nvarchar(max) NULL,
    PRIMARY KEY (FORMNAME, ID_CONTROL)
);

-- EVRERA Forms/Preguntar, Preguntas, Comment: questions and their answers (C_REVISION is MAX + 1, given by the form).
CREATE TABLE C_PS_TEMA (
    C_PS_TEMA_ID int NOT NULL PRIMARY KEY,
    DESCRIPCION  nvarchar(200) NULL
);
CREATE TABLE C_REVISIONES (
    C_REVISION         int NOT NULL PRIMARY KEY,
    C_PS_TEMA_ID       int NULL,
    TEMA_NAME          nvarchar(200) NULL,
    DESCRIPT           nvarchar(500) NULL,
    DETALLE            nvarchar(max) NULL,
    FC_MODIF           datetime NULL,
    H_MODIF            nvarchar(8) NULL,
    IdCreador          nvarchar(10) NULL,
    NOMBRE_CREADOR     nvarchar(100) NULL,
    nd                 int NULL,
    C_ANSWERTYPE       nvarchar(50) NULL,
    ACCURACY           nvarchar(50) NULL,
    C_RQ_FCREALIZACION nvarchar(200) NULL,
    REVI               nvarchar(10) NULL,
    REVISO             nvarchar(100) NULL,
    FC_RESPUESTA       datetime NULL,
    OBSERVATION        nvarchar(max) NULL,
    COMENTARIOS        nvarchar(max) NULL,
    CERRADA            bit NOT NULL DEFAULT 0
);
-- Preguntas lists the questions by its first five columns (ID, ESTADO, NOMBRE, RESPUESTA, MODIFICADO); U_idTipo is
-- the question's kind (nd), U_idVisibilidad the initials that may see it, U_Nombre its text.
EXEC(N'CREATE VIEW PreguntasOrdenadasV AS
    SELECT C_REVISION AS ID, CASE WHEN CERRADA = 1 THEN N''CERRADA'' ELSE N''ABIERTA'' END AS ESTADO, DESCRIPT AS NOMBRE,
           OBSERVATION AS RESPUESTA, FC_MODIF AS MODIFICADO, nd AS U_idTipo, IdCreador AS U_idVisibilidad, DESCRIPT AS U_Nombre
      FROM C_REVISIONES');

-- ABCP DataLayer CLS_Permission, CLS_System, CLS_ProjectPermit, CLS_RelGroupUser.
CREATE TABLE Security (
    Id          int IDENTITY(1,1) PRIMARY KEY,
    [Index]     int NULL,
    Description nvarchar(200) NULL,
    SystemId    int NULL
);
CREATE TABLE SystemInfo (
    Id          int IDENTITY(1,1) PRIMARY KEY,
    Code        nvarchar(50) NULL,
    Description nvarchar(200) NULL,
    WorkingPath nvarchar(500) NULL
);
CREATE TABLE PermisosPro (
    cIniciales nvarchar(20) NOT NULL,
    cPermiso   int NOT NULL,
    lPermiso   bit NULL,
    Level      int NULL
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

-- Welravia CLS_Bitacora joins [<DbPass>].dbo.V_USER_LOGGED to name the user of each audit entry.
EXEC(N'CREATE VIEW V_USER_LOGGED AS SELECT ID AS USID, INICIALES FROM USUARIO');

-- ABCP CLS_ABCPSTRUCT: the 21 tables VerifyPasswordsDatabaseSchema verifies. Their column types are scrubbed in the
-- structure (SQLTYPE_01 ... SQLTYPE_26, no SQL Server type), so the tables are made here, as text where the type is
-- scrubbed, and the structure finds them in place.
CREATE TABLE CARDOMODULE (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    CARDOMODULE varchar(50) NULL
);
CREATE TABLE TABLE_02 (
    FIELD_002 nvarchar(255) NOT NULL,
    FIELD_003 nvarchar(255) NOT NULL,
    FIELD_004 nvarchar(255) NOT NULL
);
CREATE TABLE CARDOCOND (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_005 nvarchar(255) NULL,
    FIELD_006 nvarchar(255) NULL,
    FIELD_007 varchar(50) NULL,
    FIELD_008 nvarchar(255) NULL,
    FIELD_009 varchar(50) NULL,
    FIELD_010 nvarchar(255) NULL,
    FIELD_011 varchar(50) NULL,
    FIELD_012 nvarchar(255) NULL,
    FIELD_013 nvarchar(255) NULL,
    FIELD_014 nvarchar(255) NULL,
    FIELD_015 nvarchar(255) NULL,
    FIELD_016 nvarchar(255) NULL,
    FIELD_017 nvarchar(255) NULL,
    FIELD_018 nvarchar(255) NULL,
    FIELD_019 nvarchar(255) NULL,
    FIELD_020 nvarchar(255) NULL,
    FIELD_021 nvarchar(255) NULL,
    FIELD_022 varchar(50) NULL,
    FIELD_023 nvarchar(255) NULL,
    FIELD_024 nvarchar(255) NULL,
    FIELD_025 nvarchar(255) NULL,
    FIELD_026 nvarchar(255) NULL,
    FIELD_027 nvarchar(255) NULL,
    FIELD_028 nvarchar(255) NULL,
    FIELD_029 nvarchar(255) NULL,
    FIELD_030 nvarchar(255) NULL,
    FIELD_031 nvarchar(255) NULL,
    FIELD_032 nvarchar(255) NULL,
    FIELD_033 nvarchar(255) NULL,
    FIELD_034 nvarchar(255) NULL,
    FIELD_035 nvarchar(255) NULL,
    FIELD_036 nvarchar(255) NULL,
    FIELD_037 nvarchar(255) NULL,
    FIELD_038 nvarchar(255) NULL,
    FIELD_039 nvarchar(255) NULL
);
CREATE TABLE OLDACTIVITYPROCESS (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_040 nvarchar(255) NULL,
    FIELD_041 nvarchar(255) NULL
);
CREATE TABLE OLDACTIVITY (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_042 nvarchar(255) NULL,
    FIELD_043 nvarchar(255) NULL,
    FIELD_044 nvarchar(255) NULL
);
CREATE TABLE OATABLE (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_045 nvarchar(255) NULL,
    FIELD_046 nvarchar(255) NULL,
    FIELD_047 nvarchar(255) NULL
);
CREATE TABLE TABLE_07 (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_048 nvarchar(255) NULL,
    FIELD_049 nvarchar(255) NULL,
    FIELD_050 nvarchar(255) NULL,
    FIELD_051 nvarchar(255) NULL,
    FIELD_052 nvarchar(255) NULL,
    FIELD_053 nvarchar(255) NULL,
    FIELD_054 nvarchar(255) NULL,
    FIELD_055 nvarchar(255) NULL,
    FIELD_056 nvarchar(255) NULL,
    FIELD_057 nvarchar(255) NULL,
    FIELD_058 nvarchar(255) NULL,
    FIELD_059 nvarchar(255) NULL,
    FIELD_060 nvarchar(255) NULL,
    FIELD_061 nvarchar(255) NULL,
    FIELD_062 nvarchar(255) NULL,
    FIELD_063 nvarchar(255) NULL,
    FIELD_064 nvarchar(255) NULL,
    FIELD_065 nvarchar(255) NULL,
    FIELD_066 nvarchar(255) NULL,
    FIELD_067 nvarchar(255) NULL,
    FIELD_068 nvarchar(255) NULL,
    FIELD_069 nvarchar(255) NULL,
    FIELD_070 nvarchar(255) NULL,
    FIELD_071 nvarchar(255) NULL,
    FIELD_072 nvarchar(255) NULL,
    FIELD_073 nvarchar(255) NULL,
    FIELD_074 nvarchar(255) NULL,
    FIELD_075 nvarchar(255) NULL,
    FIELD_076 nvarchar(255) NULL
);
CREATE TABLE TABLE_08 (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_045 nvarchar(255) NULL,
    FIELD_046 nvarchar(255) NULL,
    FIELD_047 nvarchar(255) NULL
);
CREATE TABLE TABLE_09 (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_077 nvarchar(255) NULL,
    FIELD_078 nvarchar(255) NULL,
    FIELD_079 nvarchar(255) NULL
);
CREATE TABLE TABLE_10 (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_080 nvarchar(255) NULL,
    FIELD_081 nvarchar(255) NULL,
    FIELD_082 nvarchar(255) NULL,
    FIELD_083 nvarchar(255) NULL,
    FIELD_084 nvarchar(255) NULL,
    FIELD_085 nvarchar(255) NULL,
    FIELD_086 nvarchar(255) NULL,
    FIELD_087 nvarchar(255) NULL,
    FIELD_088 nvarchar(255) NULL
);
CREATE TABLE TABLE_11 (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_089 nvarchar(255) NULL,
    FIELD_090 nvarchar(255) NULL,
    FIELD_091 nvarchar(255) NULL,
    FIELD_092 nvarchar(255) NULL,
    FIELD_093 nvarchar(255) NULL,
    FIELD_094 nvarchar(255) NULL,
    FIELD_095 nvarchar(255) NULL,
    FIELD_096 nvarchar(255) NULL,
    FIELD_097 nvarchar(255) NULL,
    FIELD_098 nvarchar(255) NULL,
    FIELD_099 nvarchar(255) NULL,
    FIELD_100 nvarchar(255) NULL,
    FIELD_101 nvarchar(255) NULL,
    FIELD_102 nvarchar(255) NULL,
    FIELD_103 nvarchar(255) NULL
);
CREATE TABLE TABLE_12 (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_104 nvarchar(255) NULL,
    FIELD_079 nvarchar(255) NULL,
    FIELD_077 nvarchar(255) NULL
);
CREATE TABLE TABLE_13 (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_105 nvarchar(255) NULL,
    FIELD_106 nvarchar(255) NULL,
    FIELD_107 nvarchar(255) NULL,
    FIELD_099 nvarchar(255) NULL,
    FIELD_097 nvarchar(255) NULL,
    FIELD_098 nvarchar(255) NULL,
    FIELD_094 nvarchar(255) NULL,
    FIELD_095 nvarchar(255) NULL,
    FIELD_096 nvarchar(255) NULL
);
CREATE TABLE TABLE_14 (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_079 nvarchar(255) NULL,
    FIELD_108 nvarchar(255) NULL
);
CREATE TABLE TABLE_15 (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_109 nvarchar(255) NULL,
    FIELD_079 nvarchar(255) NULL,
    FIELD_077 nvarchar(255) NULL
);
CREATE TABLE TABLE_16 (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_110 int NULL,
    FIELD_111 nvarchar(255) NULL,
    FIELD_112 nvarchar(255) NULL,
    FIELD_085 int NULL,
    FIELD_086 nvarchar(255) NULL,
    FIELD_113 nvarchar(255) NULL
);
CREATE TABLE TABLE_17 (
    FIELD_114 nvarchar(255) NULL,
    FIELD_115 nvarchar(255) NULL,
    FIELD_116 nvarchar(255) NULL,
    FIELD_117 nvarchar(255) NULL,
    FIELD_118 nvarchar(255) NULL,
    FIELD_119 nvarchar(255) NULL,
    FIELD_120 nvarchar(255) NULL,
    FIELD_121 nvarchar(255) NULL,
    FIELD_122 nvarchar(255) NULL,
    FIELD_123 nvarchar(255) NULL
);
CREATE TABLE TABLE_18 (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_124 nvarchar(255) NOT NULL,
    FIELD_125 nvarchar(255) NULL,
    FIELD_126 nvarchar(255) NULL,
    FIELD_127 nvarchar(255) NULL
);
CREATE TABLE TABLE_19 (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_128 nvarchar(255) NULL,
    FIELD_129 nvarchar(255) NULL,
    FIELD_130 nvarchar(255) NOT NULL,
    FIELD_107 nvarchar(255) NULL,
    FIELD_099 nvarchar(255) NULL,
    FIELD_097 nvarchar(255) NULL,
    FIELD_098 nvarchar(255) NULL,
    FIELD_094 nvarchar(255) NULL,
    FIELD_095 nvarchar(255) NULL,
    FIELD_096 nvarchar(255) NULL,
    FIELD_131 nvarchar(255) NULL,
    FIELD_132 nvarchar(255) NULL
);
CREATE TABLE TABLE_20 (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_133 nvarchar(255) NULL,
    FIELD_134 nvarchar(255) NULL,
    FIELD_130 nvarchar(255) NOT NULL,
    FIELD_131 nvarchar(255) NULL,
    FIELD_132 nvarchar(255) NULL
);
CREATE TABLE TABLE_21 (
    FIELD_001 int IDENTITY(1,1) NOT NULL,
    FIELD_133 nvarchar(255) NOT NULL,
    FIELD_079 nvarchar(255) NOT NULL,
    FIELD_077 nvarchar(255) NULL
);

-- Seed: the system the program's start names (LORVAVEXMINETRA Program.CLAVE_SISTEMA).
INSERT INTO TB_SISTEMA (NO_SISTEMA, NR_IDSISTEMA_PARAM, ST_ACTIVO) VALUES (N'MINETRA', N'MINETRA', 1);
