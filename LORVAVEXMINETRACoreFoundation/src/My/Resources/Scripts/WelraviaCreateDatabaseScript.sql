-- Welravia database of a project (CONFIG.WelraviaConnectionString; EVRERA's CONN_STRING_SIST): site configuration,
-- menus and their permissions, ribbon, option types, task lists, module variables and the audit logs.
-- Run by CHK_NET CLS_Project.CreateProjectDatabase as one batch: views and functions go through EXEC.

-- Welravia DataLayer CLS_Bitacora (audit log): CreationDate from the server, CreationHour the client's short time.
CREATE TABLE Bitacora (
    Id           int IDENTITY(1,1) PRIMARY KEY,
    UserId       int NULL,
    CreationDate datetime NULL,
    CreationHour nvarchar(10) NULL,
    LogType      int NULL,
    [Message]    nvarchar(max) NULL,
    Station      nvarchar(100) NULL
);

-- Welravia DataLayer CLS_CONFIG99 (site configuration, one row)
CREATE TABLE WELRAVIA_CONFIGURATION (
    ConfigurationId         int IDENTITY(1,1) PRIMARY KEY,
    UserName                nvarchar(50) NULL,
    ClientName              nvarchar(200) NULL,
    ClientAddress           nvarchar(500) NULL,
    RazonSocial             nvarchar(200) NULL,
    [Image]                 varbinary(max) NULL,
    ImageName               nvarchar(200) NULL,
    LogoFileData            varbinary(max) NULL,
    LogoFileName            nvarchar(200) NULL,
    SmtpServer              nvarchar(200) NULL,
    SmtpPort                int NULL,
    SmtpLogin               nvarchar(200) NULL,
    SmtpPass                nvarchar(200) NULL,
    SmtpSSL                 bit NULL,
    AdministratorEmail      nvarchar(500) NULL,
    BackupNotification      bit NULL,
    BackupNotificationDays  int NULL,
    BackupDirectory         nvarchar(500) NULL,
    BackupFrecuency         int NULL,
    IsProxy                 bit NULL,
    ProxyServer             nvarchar(200) NULL,
    ProxyPort               int NULL,
    ProxyDomain             nvarchar(200) NULL,
    ProxyLogin              nvarchar(200) NULL,
    ProxyPass               nvarchar(200) NULL,
    IsTraining              bit NULL,
    LastProductionProjectId int NULL,
    ConfigurationOptionId   int NULL
);

-- Welravia DataLayer CLS_ProductInfo
CREATE TABLE WELRAVIA_PRODUCT (
    Id              int IDENTITY(1,1) PRIMARY KEY,
    WelraviaVersion nvarchar(50) NULL
);

-- Welravia DataLayer CLS_RibbonConfiguration: ItemType 1 page, 2 group, 5 menu-option link. Descripcion is the second
-- column: the business layer's GetMenuOptionId finds an option's name in Columns(1) of SELECT *.
CREATE TABLE WELRAVIA_RIBBON_CONFIGURATION (
    Id           int IDENTITY(1,1) PRIMARY KEY,
    Descripcion  nvarchar(200) NULL,
    ParentId     int NULL,
    MenuOptionId int NULL,
    Orden        int NULL,
    ItemType     int NULL,
    ProgramCode  nvarchar(100) NULL
);
-- The items of a ribbon group (CLS_RibbonConfiguration.RibbonRemoveEmptyGroups).
EXEC(N'CREATE FUNCTION dbo.GET_COUNT_GROUP_ITEMS (@GroupId int) RETURNS int AS
BEGIN
    RETURN (SELECT COUNT(*) FROM WELRAVIA_RIBBON_CONFIGURATION WHERE ParentId = @GroupId)
END');

-- Welravia menus (CLS_NIVMEN00, CLS_MenuPermitions): NIVCOD A01, A0101 ... (root letter by kind of menu).
CREATE TABLE NIVMEN00 (
    id       int PRIMARY KEY,
    MENPAD   int NULL,
    NIVCOD   nvarchar(50) NULL,
    MENDES   nvarchar(200) NULL,
    MENSHR   nvarchar(200) NULL,
    MENSHT   nvarchar(50) NULL,
    MENACT   int NULL,
    PRGSYS   int NULL,
    PRGMEN   int NULL,
    PRGTYP   int NULL,
    VRA_ONLN int NULL,
    PRGSHT   nvarchar(100) NULL,
    PRG_MEN  int NULL,
    PRGFIL   int NULL,
    ACTCHI   int NULL,
    INACTI   int NULL
);
-- opcfil00 has no id of its own: CLS_NIVMEN00.GetTreeMenuTable joins it to NIVMEN00 and selects id unqualified.
CREATE TABLE opcfil00 (
    menid int NOT NULL
);
CREATE TABLE segopc00 (
    id     int IDENTITY(1,1) PRIMARY KEY,
    menid  int NOT NULL,
    codigo nvarchar(20) NOT NULL
);
CREATE TABLE mantab00 (
    id     int IDENTITY(1,1) PRIMARY KEY,
    mantab nvarchar(100) NULL,
    manclv nvarchar(200) NULL,
    inacti int NULL
);
CREATE TABLE NIVMEN19 (nms_initials     nvarchar(20) NOT NULL, nms_item int NOT NULL, Permition bit NULL);
CREATE TABLE NIVMEN20 (nms_positioncode nvarchar(50) NOT NULL, nms_item int NOT NULL, Permition bit NULL);
CREATE TABLE NIVMEN21 (nms_groupcode    nvarchar(50) NOT NULL, nms_item int NOT NULL, Permition bit NULL);
-- One row per permitted menu item and holder (user, position or group): OPTIONCODE is the item, ID_ITEM_FATHER its
-- parent, ID_ITEM_CHILD its children.
EXEC(N'CREATE VIEW VW_UserMenuPermitions AS
    SELECT p.nms_initials, CAST(NULL AS nvarchar(50)) AS nms_positioncode, CAST(NULL AS nvarchar(50)) AS nms_groupcode,
           n.id AS OPTIONCODE, n.MENPAD AS ID_ITEM_FATHER, c.id AS ID_ITEM_CHILD
      FROM NIVMEN19 p INNER JOIN NIVMEN00 n ON n.id = p.nms_item LEFT JOIN NIVMEN00 c ON c.MENPAD = n.id
     WHERE p.Permition = 1
    UNION ALL
    SELECT NULL, p.nms_positioncode, NULL, n.id, n.MENPAD, c.id
      FROM NIVMEN20 p INNER JOIN NIVMEN00 n ON n.id = p.nms_item LEFT JOIN NIVMEN00 c ON c.MENPAD = n.id
     WHERE p.Permition = 1
    UNION ALL
    SELECT NULL, NULL, p.nms_groupcode, n.id, n.MENPAD, c.id
      FROM NIVMEN21 p INNER JOIN NIVMEN00 n ON n.id = p.nms_item LEFT JOIN NIVMEN00 c ON c.MENPAD = n.id
     WHERE p.Permition = 1');

-- Welravia DataLayer CLS_FILE01 (menu options; Id is MAX(Id) + 1, given by the insert) and their item types.
CREATE TABLE Tipo_Item_Menu (
    ID          int PRIMARY KEY,
    DESCRIPCION nvarchar(100) NULL
);
CREATE TABLE Opciones_Menu (
    Id                   int PRIMARY KEY,
    Id_Menu              int NULL,
    Id_Tipo_Item         int NULL,
    RUTA_ARCHIVO         nvarchar(500) NULL,
    DESCRIPCION_CORTA    nvarchar(100) NULL,
    DESCRIPCION_LARGA    nvarchar(500) NULL,
    Parametros           nvarchar(500) NULL,
    FECHA_CREACION       datetime NULL,
    FECHA_MODIFICACION   datetime NULL,
    USUARIO_CREACION     nvarchar(50) NULL,
    USUARIO_MODIFICACION nvarchar(50) NULL,
    FECHA_ARCHIVO        datetime NULL,
    TAMANO_ARCHIVO       int NULL,
    URL_DOCUMENTACION    nvarchar(500) NULL,
    SOURCE_CODE          nvarchar(100) NULL,
    icono                varbinary(max) NULL,
    file_data            varbinary(max) NULL
);

-- Welravia DataLayer CLS_EXEC02 (option types)
CREATE TABLE EJ_CTEXECONF (
    ID        int IDENTITY(1,1) PRIMARY KEY,
    EXEC_TYPE nvarchar(100) NULL,
    EXEC_PATH nvarchar(500) NULL,
    EXEC_ICON nvarchar(500) NULL
);

-- Welravia DataLayer CLS_ModuleVariablesDAL and CLS_SESS_VARS_CAT (module variables)
CREATE TABLE NOMINA65 (
    ModuleName   nvarchar(100) NOT NULL,
    VariableName nvarchar(100) NOT NULL,
    Description  nvarchar(500) NULL,
    Type         nvarchar(50) NULL,
    CreateDate   datetime NULL,
    Mode         nvarchar(50) NULL
);
CREATE TABLE SESS_VARS_CAT (
    Module_Name nvarchar(100) NOT NULL,
    Var_Name    nvarchar(100) NOT NULL,
    Var_Desc    nvarchar(500) NULL,
    Var_Type    nvarchar(50) NULL,
    Create_Date datetime NULL,
    Var_Mode    nvarchar(50) NULL
);

-- Welravia DataLayer CLS_TASKLIST_HDR, CLS_TASKLIST_DET (ItemOrder from 1) and CLS_TASKLIST_LOG
CREATE TABLE TASKLIST_HDR (
    ID              int IDENTITY(1,1) PRIMARY KEY,
    CODE            nvarchar(50) NULL,
    NAME            nvarchar(100) NULL,
    DESCRIPTION     nvarchar(500) NULL,
    ENABLED_STATUS  int NULL,
    CREATION_DATE   datetime NULL,
    CREATION_USER   nvarchar(20) NULL,
    CURRENT_STEP    int NULL,
    IS_SILENCE_MODE bit NULL
);
CREATE TABLE KL_TASKLIST_DETAILS (
    TaskListId      int NOT NULL,
    ItemId          int NULL,
    ItemDescription nvarchar(200) NULL,
    ItemTypeId      int NULL,
    ItemParam       nvarchar(500) NULL,
    ItemOrder       int NULL,
    NextItemSucc    int NULL,
    NextItemFail    int NULL,
    EnabledStatus   int NULL,
    ExecutionStatus int NULL,
    LastExecution   datetime NULL,
    InputVariables  nvarchar(max) NULL,
    OutputVariables nvarchar(max) NULL
);
CREATE TABLE OPER_MINETRA_TASKLIST_LOG (
    Id            int IDENTITY(1,1) PRIMARY KEY,
    TaskList_Id   int NULL,
    TaskList_Name nvarchar(100) NULL,
    Item_Id       int NULL,
    Item_Desc     nvarchar(200) NULL,
    Item_Order    int NULL,
    Event_Type    int NULL,
    Event_Date    datetime NULL,
    Event_Desc    nvarchar(max) NULL,
    Event_Result  int NULL,
    Event_User    nvarchar(50) NULL
);

-- EVRERA Classes/CLS_ITEMS and CLS_ITEMS_FILE (CONN_STRING_SIST): menu items, their documents and file types.
-- CLS_ITEMS inserts without a column list, in this column order; OpcItem01 (its sort key) follows the option.
CREATE TABLE CFG_MENU (
    ID        int IDENTITY(1,1) PRIMARY KEY,
    IDPADRE00 int NOT NULL DEFAULT 0,
    CveItem01 nvarchar(50) NULL,
    OPCITEM00 nvarchar(100) NULL,
    DESITEM00 nvarchar(255) NULL,
    Activo    bit NULL,
    Acceso    bit NULL,
    Permiso   int NULL,
    Sistema   int NULL,
    OpcItem01 AS (CAST(OPCITEM00 AS nvarchar(100)))
);
CREATE TABLE CFG_MENU_DOCS (
    Id            int IDENTITY(1,1) PRIMARY KEY,
    IDPADRE00     int NOT NULL,
    TIPOARC00     int NULL,
    ARCHIVO00     nvarchar(500) NULL,
    NomItem01     nvarchar(30) NULL,
    DESITEM00     nvarchar(255) NULL,
    Parametro     nvarchar(500) NULL,
    ICON000       varbinary(max) NULL,
    DateFiled     datetime NULL,
    Usuario       nvarchar(50) NULL,
    FILEDATE      datetime NULL,
    FILELENG      bigint NULL,
    ActualArchivo varbinary(max) NULL
);
CREATE TABLE UPD_TYPE_FILE (
    TipoArchId00   int PRIMARY KEY,
    TipoArchDesc00 nvarchar(100) NULL,
    TipoArchivo00  nvarchar(20) NULL
);

-- EVRERA Funciones.push_bitacora_/push_error_ and the backup log.
CREATE TABLE TBL_BITACORA (
    Id      int IDENTITY(1,1) PRIMARY KEY,
    usrId   int NULL,
    Fecha   datetime NULL,
    Hora    nvarchar(20) NULL,
    Tipo    int NULL,
    Mensaje nvarchar(max) NULL,
    Equipo  nvarchar(100) NULL,
    Usr_SO  nvarchar(128) NULL
);
CREATE TABLE TBL_BITACORA_RESPALDOS (
    Id              int IDENTITY(1,1) PRIMARY KEY,
    Usr             nvarchar(50) NULL,
    Equipo          nvarchar(100) NULL,
    SO              nvarchar(100) NULL,
    UserLogin       nvarchar(128) NULL,
    Fecha           datetime NULL,
    Hora            nvarchar(20) NULL,
    FhaRestauracion datetime NULL,
    FhaRespaldo     datetime NULL,
    Archivo         nvarchar(500) NULL
);

-- Welravia CLS_TableStruct: DetData, Hidro and Condiciones, which VerifyWelraviaDatabaseSchema verifies. The tables are
-- made here and the structure finds them in place.
CREATE TABLE DetData (
    idProyecto numeric(18, 0) NOT NULL,
    idEscenario numeric(18, 0) NOT NULL,
    Escenario nvarchar(250) NULL,
    Caudal decimal(18, 4) NULL,
    UnidadMedida varchar(50) NULL,
    Anio numeric(18, 0) NOT NULL,
    Mes numeric(18, 0) NULL,
    Dia numeric(18, 0) NULL,
    Version numeric(18, 0) NULL,
    Procesado numeric(18, 0) NULL,
    Prioridad smallint NULL,
    Secuencia smallint NULL,
    Fecha datetime NULL
);
CREATE TABLE Hidro (
    idProyecto numeric(18, 0) NOT NULL,
    Albur nvarchar(50) NULL,
    idEscenario numeric(18, 0) NULL,
    Escenario nvarchar(250) NULL,
    Anio numeric(18, 0) NULL,
    idHidro numeric(18, 0) NULL,
    FechaAlta datetime NOT NULL,
    Notas nvarchar(500) NULL,
    Periodo numeric(18, 0) NULL,
    Responsable nvarchar(100) NULL
);
CREATE TABLE Condiciones (
    Tipo nvarchar(100) NOT NULL,
    Condicion nvarchar(7) NOT NULL,
    Valor nvarchar(500) NULL,
    Concepto nvarchar(100) NULL,
    InsertDate datetime NULL,
    referencias nvarchar(150) NULL
);
