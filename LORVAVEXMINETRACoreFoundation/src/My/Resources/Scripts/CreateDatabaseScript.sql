-- eBook (System) database of a project (CONFIG.SystemConnectionString, CONN_STRING_BOOK): books, templates and their
-- fields, helps, reports, workspaces, dashboards, attachments, notes, imports and the first-generation book tables.
-- Run by CHK_NET CLS_Project.CreateProjectDatabase as one batch: views go through EXEC. The procedures and functions
-- are made by the verification that follows (Constant.BDCurrentVersion). Each book's own header and detail tables are
-- made by the eBook engine (CLS_MAESTRA) when the book is created, not here.

-- ============================================================ books (CLS_Conf_Bloq, CLS_BookInfo.FieldMap)
CREATE TABLE CL_LIBROS (
    Id                      int IDENTITY(1,1) PRIMARY KEY,
    Nombre                  nvarchar(100) NOT NULL,
    Descripcion             nvarchar(500) NULL,
    ConfPlantillasId        int NULL,
    FechaCreacion           datetime NULL DEFAULT (GETDATE()),
    FechaCierre             datetime NULL,
    FolioInicial            int NULL DEFAULT (1),
    FolioActual             int NULL DEFAULT (1),
    Status                  nvarchar(10) NULL,
    UltimoUsuario           nvarchar(50) NULL,
    FechaUltimaModificacion datetime NULL,
    ReporteFinal            nvarchar(255) NULL,
    Posicion                int NULL,
    EsMensual               char(1) NULL,
    ReporteIntermedio       nvarchar(255) NULL,
    OptionalProcess         nvarchar(255) NULL,
    OptionalParameters      nvarchar(255) NULL,
    MandatoryProcess        nvarchar(255) NULL,
    MandatoryParameters     nvarchar(255) NULL,
    EsVirtual               int NULL,  -- read as 1 or 0 (CLS_Conf_Bloq.GetBook)
    EsAreaDeTrabajo         bit NULL,
    EsLibroInterno          bit NULL,
    EsLibroExcel            bit NULL,
    Parcial1                nvarchar(100) NULL,
    Parcial2                nvarchar(100) NULL,
    Parcial3                nvarchar(100) NULL,
    Parcial4                nvarchar(100) NULL,
    Parcial5                nvarchar(100) NULL,
    ListaTareas1            int NULL,
    ListaTareas2            int NULL,
    Carpeta                 nvarchar(255) NULL,
    EsForModule             bit NULL,
    ModuleName              nvarchar(100) NULL,
    IdObjetoObligatorio     int NULL,
    Notas                   nvarchar(500) NULL,
    Documentacion           nvarchar(max) NULL,
    Eliminado               bit NULL DEFAULT (0),
    PlantillaOrigenId       int NULL,
    TablaEncabezado         nvarchar(128) NULL,
    TablaDetalle            nvarchar(128) NULL,
    Icono                   nvarchar(255) NULL,
    FechaEliminacion        datetime NULL,
    -- read by the helps (CLS_Help GetTop10HelpTable/GetAllHelpTable): a book is deleted once it has its deletion date
    Deleted                 AS (CASE WHEN FechaEliminacion IS NULL THEN 0 ELSE 1 END),
    DeletedAt               AS (FechaEliminacion)
);
CREATE TABLE NC_USUARIOS_LIBROS (Id int IDENTITY(1,1) PRIMARY KEY, LibroId int NOT NULL, UsuarioId int NULL);
CREATE TABLE CL_CONF_LIBROS_USUARIOS (Id int NOT NULL, UsuarioId int NULL);
CREATE TABLE CL_LIBROS_SUBTOTALES (Id int NOT NULL, Campo nvarchar(128) NULL);

-- A book's header and detail tables (CLS_MAESTRA.GetHeaderTableName/GetDetailTableName, Functions): id = CL_LIBROS.Id,
-- nom_tabla = the book's name, nombre = its table, the one given to the book or bloqenc_<Id> / bloqdet_<Id>
-- (CLS_Book.CreateNormalBookTables).
EXEC(N'CREATE VIEW ebook_documentos_capturados_enc AS
    SELECT Id AS id, Nombre AS nom_tabla,
           CASE WHEN ISNULL(TablaEncabezado, N'''') = N'''' THEN N''bloqenc_'' + CAST(Id AS nvarchar(20)) ELSE TablaEncabezado END AS nombre
      FROM CL_LIBROS');
EXEC(N'CREATE VIEW ebook_documentos_capturados_details AS
    SELECT Id AS id, Nombre AS nom_tabla,
           CASE WHEN ISNULL(TablaDetalle, N'''') = N'''' THEN N''bloqdet_'' + CAST(Id AS nvarchar(20)) ELSE TablaDetalle END AS nombre
      FROM CL_LIBROS');
-- Every table the engine creates for a book (CLS_MAESTRA: insert into dbo.eBOOK_AREAS values ('<table>')).
CREATE TABLE eBOOK_AREAS (id_nombres int IDENTITY(1,1) PRIMARY KEY, area nvarchar(128) NOT NULL);
-- CLS_Book.DocumentExistsInBook
CREATE TABLE TMP_Book (RecordId int NOT NULL);

-- ============================================================ templates (CLS_CONF_DOC; Tipo_Doc = CLS_TemplateInfo.eType)
CREATE TABLE TB_CONF_DOC (
    Cve_Doc         int IDENTITY(1,1) PRIMARY KEY,
    Tipo_Doc        int NULL,
    Desc_Doc        nvarchar(255) NULL,
    Ult_Pasw        nvarchar(50) NULL,
    Ult_Acc         datetime NULL DEFAULT (GETDATE()),
    Alto_Pnlenc     int NULL,
    Reporte         nvarchar(255) NULL,
    PlantillaPadre  int NULL,
    Cve_Bloq        int NULL,
    Estatus         char(1) NULL,
    Common_Template int NULL,
    Version         nvarchar(50) NULL
);
-- The templates as the template search (DataLayer CLS_Template.FindBy) and CheckRelatedBookStruct read them, with the
-- section of their general data (GRL).
EXEC(N'CREATE VIEW dtic_sch_doc AS SELECT t.*, CAST(N''GRL'' AS nvarchar(10)) AS Tipo_Sec FROM TB_CONF_DOC t');
-- The views (CLS_VIEW: templates read with the book they belong to).
EXEC(N'CREATE VIEW VW_PROCNASA AS SELECT t.*, t.Cve_Bloq AS Bookid FROM TB_CONF_DOC t');
CREATE TABLE dtic_sch_bloq (
    cve_bloq  int NULL,
    Nom_Bloq  nvarchar(50) NULL,
    Cve_Sec   nvarchar(20) NULL,
    Desc_Bloq nvarchar(100) NULL,
    cve_doc   int NOT NULL,
    Tipo_Sec  nvarchar(10) NULL,
    Orden     int NULL
);
-- The general (GRL) section of each template type: its name and record length.
CREATE TABLE dtic_sec_tpl (
    Tipo_Plant int NOT NULL,
    Nombre     nvarchar(128) NOT NULL,
    Long_reg   int NULL
);
CREATE TABLE dtic_grl_tpl (
    cve_doc   int NOT NULL,
    Nombre    nvarchar(128) NOT NULL,
    Tipo_Sec  nvarchar(10) NULL,
    long_fld  int NULL,
    valid     char(1) NULL,
    requerido bit NULL,
    OBLI      char(1) NULL,
    Tipo_Busq char(1) NULL
);

-- Key fields of a template (CLS_DOC_CVE02). Its insert writes text values as ' x ', so the flags hold a few characters.
CREATE TABLE DOC_CVE02 (
    Id                       int IDENTITY(1,1) PRIMARY KEY,
    TemplateID               int NULL,
    Description              nvarchar(255) NULL,
    HelpId                   int NULL,
    IsMandatory              nvarchar(10) NULL,
    Coord_X                  int NULL,
    Coord_Y                  int NULL,
    SectionType              nvarchar(10) NULL,
    TabIndex                 int NULL,
    Width                    int NULL,
    FieldName                nvarchar(255) NULL,
    ParentField              nvarchar(255) NULL,
    FilterField              nvarchar(255) NULL,
    BASE01_id                int NULL,
    BindingField             nvarchar(255) NULL,
    IsKeyField               nvarchar(10) NULL,
    BindingTable             int NULL,
    IsPassword               nvarchar(10) NULL,
    Hide                     nvarchar(10) NULL,
    PasswordTable            int NULL,
    WebService               nvarchar(500) NULL,
    [Unique]                 nvarchar(10) NULL,
    [ReadOnly]               nvarchar(10) NULL,
    BaseField                nvarchar(50) NULL,
    Definitive               nvarchar(10) NULL,
    ReportLabel              nvarchar(255) NULL,
    Documentation            nvarchar(max) NULL,
    SpecialValidation        nvarchar(max) NULL,
    SpecialFunction          nvarchar(max) NULL,
    AutomaticSpecialFunction nvarchar(10) NULL,
    DefaultValue             nvarchar(500) NULL,
    PageIndex                int NULL,
    EnvironmentVariable      int NULL,
    DisplayFormat            nvarchar(100) NULL,
    ActualizaChecka          nvarchar(10) NULL,
    FunctionInParameters     nvarchar(max) NULL,
    FunctionOutParameters    nvarchar(max) NULL
);
-- Number fields of a template (CLS_Doc_Num03)
CREATE TABLE Doc_Num03 (
    Id_Num                int IDENTITY(1,1) PRIMARY KEY,
    Cve_Doc               int NULL,
    Dato_Num              nvarchar(255) NULL,
    C_Num                 int NULL,
    O_Num                 nvarchar(10) NULL,
    Coord_X               int NULL,
    Coord_Y               int NULL,
    Tipo_Sec              nvarchar(10) NULL,
    Idx_Tab               int NULL,
    Width                 int NULL,
    Nom_Col               nvarchar(255) NULL,
    Valida                nvarchar(255) NULL,
    Cmp_Padre             nvarchar(255) NULL,
    Cmp_Filtro            nvarchar(255) NULL,
    Plantilla             int NULL,
    Cmp_Binding           nvarchar(255) NULL,
    Llave                 nvarchar(10) NULL,
    Tab_Bng               int NULL,
    Oculto                nvarchar(10) NULL,
    Unico                 nvarchar(10) NULL,
    Formula               nvarchar(max) NULL,
    Letra                 nvarchar(10) NULL,
    OrdenCalculo          int NULL,
    Nom_SoloL             nvarchar(10) NULL,
    CmpBase               nvarchar(10) NULL,
    Rel_Def               nvarchar(10) NULL,
    Nombre                nvarchar(255) NULL,
    Documentacion         nvarchar(max) NULL,
    ValidacionEsp         nvarchar(max) NULL,
    FuncionEsp            nvarchar(max) NULL,
    FuncionAutomatica     nvarchar(10) NULL,
    LinkBook              int NULL,
    LinkVista             int NULL,
    DefValue              nvarchar(500) NULL,
    Page_Index            int NULL,
    Totalizable           bit NULL,
    EnvironmentVariable   int NULL,
    DisplayFormat         nvarchar(100) NULL,
    Actualiza             nvarchar(10) NULL,
    FunctionInParameters  nvarchar(max) NULL,
    FunctionOutParameters nvarchar(max) NULL
);
-- Text and date fields of a template (CLS_DOC_GRL01, through the MINETRA_CORE_CFG_DOCS_GRL01_* procedures)
CREATE TABLE DOC_GRL01 (
    Id_Dato01             int IDENTITY(1,1) PRIMARY KEY,
    Cve_Doc               int NULL,
    Dato_Gen              nvarchar(255) NULL,
    F_Obs                 nvarchar(10) NULL,
    C_Dato                int NULL,
    O_Dato                nvarchar(10) NULL,
    Coord_X               smallint NULL,
    Coord_Y               smallint NULL,
    Tipo_Sec              nvarchar(10) NULL,
    Longitud              smallint NULL,
    Idx_Tab               smallint NULL,
    Width                 smallint NULL,
    Nom_Col               nvarchar(255) NULL,
    Cmp_Padre             nvarchar(255) NULL,
    Cmp_Filtro            nvarchar(255) NULL,
    Plantilla             int NULL,
    Cmp_Binding           nvarchar(255) NULL,
    Llave                 nvarchar(10) NULL,
    Tab_Bng               int NULL,
    Oculto                nvarchar(10) NULL,
    Unico                 nvarchar(10) NULL,
    Multiple              nvarchar(10) NULL,
    SoloLectura           nvarchar(10) NULL,
    CmpBase               nvarchar(10) NULL,
    Rel_Def               nvarchar(10) NULL,
    Nombre                nvarchar(255) NULL,
    Documentacion         nvarchar(max) NULL,
    ValidacionEsp         nvarchar(max) NULL,
    FuncionEsp            nvarchar(max) NULL,
    FuncionAutomatica     nvarchar(10) NULL,
    DefValue              nvarchar(500) NULL,
    HourType              bit NULL,
    Multilinea            bit NULL,
    Field_is_Email        smallint NULL,
    Page_Index            int NULL,
    EnvironmentVariable   int NULL,
    DisplayFormat         nvarchar(100) NULL,
    ActualizaChecka       nvarchar(10) NULL,
    FunctionInParameters  nvarchar(max) NULL,
    FunctionOutParameters nvarchar(max) NULL
);
-- The field designer's relational ids (CLS_IDRELACIONAL, BookELE_1_ID_RELACIONAL_eBook_* procedures)
CREATE TABLE ID_RELACIONAL_eBook (
    CVE_ID_REL int IDENTITY(1,1) PRIMARY KEY,
    CVE_BLOQ   int NULL,
    NUM_DOC    int NULL,
    CVE_ENC    int NULL,
    FHA_ALTA   datetime NULL DEFAULT (GETDATE())
);

-- ============================================================ helps (CLS_TAB_EST, CLS_Help)
CREATE TABLE Tab_Est (
    Tab_Est_Id  int IDENTITY(1,1) PRIMARY KEY,
    Cod_Tab_Est nvarchar(50) NULL,
    Tab_Est_Des nvarchar(255) NULL,
    Tab_Nom     nvarchar(128) NULL,
    Valor1      nvarchar(128) NULL,
    valor2      nvarchar(128) NULL,
    valor3      nvarchar(128) NULL,
    valor4      nvarchar(128) NULL,
    valor5      nvarchar(128) NULL,
    valor6      nvarchar(128) NULL,
    Marco1      nvarchar(100) NULL,
    Marco2      nvarchar(100) NULL,
    Marco3      nvarchar(100) NULL,
    Marco4      nvarchar(100) NULL,
    Marco5      nvarchar(100) NULL,
    Marco6      nvarchar(100) NULL,
    Libro_Id    int NULL,
    Status      char(1) NULL,
    Filtro_Id   int NULL
);
CREATE TABLE Contador (contador int NOT NULL DEFAULT (0));
-- The helps as CLS_Help searches them: the Tab_Est rows under the help's own names (Status 1 active; E deleted).
EXEC(N'CREATE VIEW cfg_tab_est AS
    SELECT t.*, t.Tab_Est_Id AS Id, t.Cod_Tab_Est AS Code, t.Tab_Est_Des AS Description, t.Tab_Nom AS TableName,
           t.Valor1 AS Field1, t.valor2 AS Field2, t.valor3 AS Field3, t.valor4 AS Field4, t.valor5 AS Field5, t.valor6 AS Field6,
           t.Marco1 AS Header1, t.Marco2 AS Header2, t.Marco3 AS Header3, t.Marco4 AS Header4, t.Marco5 AS Header5, t.Marco6 AS Header6,
           t.Libro_Id AS MultipleBookId, t.Filtro_Id AS FilterId,
           CASE WHEN t.Status = ''E'' THEN 1 ELSE 0 END AS Deleted, CAST(NULL AS datetime) AS DeletedAt
      FROM Tab_Est t');
CREATE TABLE cfg_book_relations (
    Id           int IDENTITY(1,1) PRIMARY KEY,
    MasterBookId int NOT NULL,
    DetailBookId int NOT NULL,
    MasterField  nvarchar(128) NULL,
    DetailField  nvarchar(128) NULL,
    Deleted      bit NOT NULL DEFAULT (0),
    DeletedAt    datetime NULL
);

-- ============================================================ attachments, audit log, notes
CREATE TABLE FileAttach (
    Id          int IDENTITY(1,1) PRIMARY KEY,
    FileName    nvarchar(255) NULL,
    FileSize    int NULL,
    FileData    varbinary(max) NULL,
    ContentType nvarchar(100) NULL,
    ProgramSec  nvarchar(100) NULL,
    IdSec       int NULL,
    AttachDate  datetime NULL DEFAULT (GETDATE())
);
CREATE TABLE EBK_File_Field_Attachment (
    Id           int IDENTITY(1,1) PRIMARY KEY,
    FileName     nvarchar(255) NULL,
    FileSize     real NULL,
    FileData     varbinary(max) NULL,
    ContentType  nvarchar(30) NULL,
    BookId       int NOT NULL,
    SectionType  char(1) NULL,
    RowId        int NOT NULL,
    FieldName    nvarchar(50) NOT NULL,
    UserInitials nvarchar(6) NULL,
    UploadDate   datetime NULL DEFAULT (GETDATE())
);
-- eBOOK.DataLayer CLS_Bitacora (WhatCollection = CLS_Bitacora_Info.Field_*)
CREATE TABLE Bitacora (
    Id        int IDENTITY(1,1) PRIMARY KEY,
    UserBita  int NULL,
    fhabita   datetime NULL,
    tipobita  int NULL,
    descbita  nvarchar(max) NULL,
    NetBita   nvarchar(100) NULL
);
CREATE TABLE Notas (
    Id      int IDENTITY(1,1) PRIMARY KEY,
    TabName nvarchar(128) NOT NULL,
    Num_Doc int NOT NULL,
    Nota    nvarchar(max) NULL
);
-- Field notes (CLS_NOTAS_CAMPO) live in schema proc_mun300.
EXEC(N'CREATE SCHEMA proc_mun300');
CREATE TABLE proc_mun300.et_notas_campo (
    id       int IDENTITY(1,1) PRIMARY KEY,
    cve_bloq int NULL,
    num_doc  int NULL,
    campo    nvarchar(128) NULL,
    tipo_sec nvarchar(10) NULL,
    renglon  int NULL,
    nota     nvarchar(max) NULL
);

-- ============================================================ reports (CLS_BaseConf_ReportesDAL, CLS_Conf_ReportesDAL, CLS_CONF_REPORTES, CLS_Report)
CREATE TABLE ReportesXconsulta (
    Id                  int IDENTITY(1,1) PRIMARY KEY,
    Nombre              nvarchar(128) NOT NULL,
    Descripcion         nvarchar(500) NULL,
    Tipo                int NULL,
    Configuracion       nvarchar(max) NULL,
    Esbasico            bit NULL,
    SqlStatement        nvarchar(max) NULL,
    ReporteX            bit NULL,
    IdWBookMaster       int NULL,
    NombreProcedimiento nvarchar(128) NULL,
    IsActive            char(1) NULL DEFAULT ('1'),
    IsCommonTemplate    bit NULL,
    GenerateXls         bit NULL,
    GenerateXml         bit NULL,
    IdMailHelp          int NULL,
    ActualizarPorChk    bit NULL
);
-- The reports as CLS_Conf_ReportesDAL finds them (Id_Reporte, REPORTE) together with the columns it reads back.
EXEC(N'CREATE VIEW CNF_REPORTES AS
    SELECT r.*, r.Id AS Id_Reporte, r.Nombre AS REPORTE, r.ReporteX AS Id_ReporteX, r.NombreProcedimiento AS StoredProcedure
      FROM ReportesXconsulta r');
CREATE TABLE CNF_PREGUNTAS_REPORTE (
    Id          int IDENTITY(1,1) PRIMARY KEY,
    Id_Reporte  int NOT NULL,
    Pregunta    nvarchar(255) NULL,
    Parametro   nvarchar(128) NULL,
    TipoDato    nvarchar(20) NULL,
    Orden       int NULL
);
CREATE TABLE CNF_REPORTES_FILE_ATTACH (
    Id         int IDENTITY(1,1) PRIMARY KEY,
    Id_Reporte int NOT NULL,
    IdFile     int NULL
);
CREATE TABLE ebOOK_REPORT_QUESTIONS (
    ID        int IDENTITY(1,1) PRIMARY KEY,
    IdReporte int NULL
);
CREATE TABLE EncuestaLog (
    Id        int IDENTITY(1,1) PRIMARY KEY,
    IdReporte int NOT NULL,
    Usuario   nvarchar(50) NULL,
    Fecha     datetime NULL DEFAULT (GETDATE())
);
CREATE TABLE CONF_REPORTES (
    ID              int IDENTITY(1,1) PRIMARY KEY,
    NOMBRE          nvarchar(128) NULL,
    CADENA          nvarchar(4000) NULL,
    CADENA45        nvarchar(4000) NULL,
    CADENA89        nvarchar(4000) NULL,
    BASICO          bit NULL,
    SENTENCIA_SQL   nvarchar(4000) NULL,
    SENTENCIA_SQL45 nvarchar(4000) NULL,
    SENTENCIA_SQL89 nvarchar(4000) NULL,
    REPORTEX        bit NULL,
    TABLERO         int NULL,
    STODPROC        nvarchar(128) NULL,
    ESTATUS         nvarchar(20) NULL,
    COMMON_TEMPLATE int NULL,
    GENERATE_XLS    bit NULL,
    GENERATE_XML    bit NULL,
    IDHELPMAIL      int NULL,
    book_id         int NULL,
    idengine        int NULL
);
CREATE TABLE CONF_REPORTES_CAMPOS (
    Id        int IDENTITY(1,1) PRIMARY KEY,
    IdReporte int NOT NULL,
    Param     nvarchar(128) NULL,
    Condicion nvarchar(max) NULL
);
CREATE TABLE conf_reportes_pgaskables (
    Id               int IDENTITY(1,1) PRIMARY KEY,
    ID_CONF_REPORTES int NOT NULL,
    Pregunta         nvarchar(255) NULL
);

-- ============================================================ workspaces (CLS_WorkSpace, CLS_SessWorkSpace, CLS_WSMAXDETAIL)
CREATE TABLE gPurge (
    Id       int IDENTITY(1,1) PRIMARY KEY,
    [date]   datetime NULL,
    tables   nvarchar(255) NULL,
    [user]   nvarchar(50) NULL,
    action   nvarchar(50) NULL
);
CREATE TABLE Dictionary (idBook int NOT NULL PRIMARY KEY, BookName nvarchar(128) NULL);
CREATE TABLE Bookshelf (Id int IDENTITY(1,1) PRIMARY KEY, idbook int NOT NULL);
CREATE TABLE WorkSpaces_Features (Id int IDENTITY(1,1) PRIMARY KEY, Idbook int NOT NULL, Idbook_Main int NOT NULL);
CREATE TABLE Config (
    Id        int IDENTITY(1,1) PRIMARY KEY,
    idBook    int NOT NULL,
    idBookEnc int NULL,
    TableName nvarchar(128) NULL,
    BookType  int NULL
);
CREATE TABLE SessWorkSpace (
    Id               int IDENTITY(1,1) PRIMARY KEY,
    WsReport_Id      int NULL,
    User_Ini         nvarchar(10) NULL,
    Chain_1          nvarchar(2000) NULL,
    Chain_2          nvarchar(2000) NULL,
    Chain_3          nvarchar(2000) NULL,
    SQL_Statement_1  nvarchar(2000) NULL,
    SQL_Statement_2  nvarchar(2000) NULL,
    SQL_Statement_3  nvarchar(2000) NULL,
    Actual_Prompts   nvarchar(max) NULL,
    Filter_Selection nvarchar(max) NULL,
    Aditional_Info1  nvarchar(max) NULL,
    Aditional_Info2  nvarchar(max) NULL,
    Aditional_Info3  nvarchar(max) NULL,
    Display_Sequence int NULL
);
-- A session's workspace as it is read back (the same rows).
EXEC(N'CREATE VIEW WorkSpaceReports AS SELECT * FROM SessWorkSpace');

-- ============================================================ dashboards (CLS_CONF20, CLS_EFCONF20, CLS_CONF_NIVEL, CLS_DashBoard)
CREATE TABLE CONF20 (
    BDId20                   int IDENTITY(1,1) PRIMARY KEY,
    BDDepto20                int NULL,
    BDNombre20               nvarchar(100) NULL,
    BDPrompt20               nvarchar(max) NULL,
    BDNomRep20               nvarchar(128) NULL,
    BDNumEmp20               int NULL,
    BDCveTin20               int NULL,
    Menu20                   int NULL,
    Estatus                  nvarchar(10) NULL,
    ForRep20                 nvarchar(255) NULL,
    Cvebloq20                int NULL,
    RutaXls20                nvarchar(255) NULL,
    XlsFormateado20          nvarchar(255) NULL,
    crystalReports           nvarchar(255) NULL,
    BDMaximoDetalleCaroneERP bit NULL,
    BDIdReportCaroneERP      int NULL,
    Attach20                 bit NULL,
    BDProcedure20            nvarchar(128) NULL,
    BDBloqDet20              int NULL,
    BDVistaDet20             int NULL,
    ColNumDoc20              nvarchar(128) NULL,
    AllowZeros               bit NULL,
    MostrarDivisaEnBP        bit NULL,
    PivotDetail              bit NULL
);
CREATE TABLE confignivel (
    Id             int IDENTITY(1,1) PRIMARY KEY,
    Columna        nvarchar(128) NULL,
    Col_Descri     nvarchar(255) NULL,
    Tipo           nvarchar(20) NULL,
    Orden          int NULL,
    Tablero        int NULL,
    Estatus        nvarchar(10) NULL,
    Ocultar        bit NULL,
    ShowPercentage bit NULL
);
CREATE TABLE PSET_TOOLTIPS (Id int IDENTITY(1,1) PRIMARY KEY, Control nvarchar(128) NULL, ToolTip nvarchar(500) NULL);

-- ============================================================ variables, filters and imports
CREATE TABLE Conf_VariablesX (
    Id                  int IDENTITY(1,1) PRIMARY KEY,
    Variable            nvarchar(128) NULL,
    Descripcion         nvarchar(255) NULL,
    Tipo_Dato           nvarchar(20) NULL,
    TablaDato           nvarchar(128) NULL,
    Campo               nvarchar(128) NULL,
    Comparativo         nvarchar(20) NULL,
    DefValue            nvarchar(255) NULL,
    Id_Conf             int NULL,
    HelpId              int NULL,
    EnvironmentVariable int NULL
);
CREATE TABLE SESSVARS_HDR (
    Session_Id     int IDENTITY(1,1) PRIMARY KEY,
    Create_Date    datetime NULL DEFAULT (GETDATE()),
    Create_User    nvarchar(50) NULL,
    Session_Status smallint NULL
);
CREATE TABLE SESSVARS_DET (
    Session_Id int NOT NULL,
    VAR_NAME   nvarchar(128) NOT NULL,
    VAR_VALUE  nvarchar(max) NULL
);
CREATE TABLE CNF_EXCEL_IMPORT (
    Id                   int IDENTITY(1,1) PRIMARY KEY,
    CVE_PLANTILLA_EI     int NULL,
    CVE_LIBRO_EI         int NULL,
    NOM_HOJA_LIBRO       nvarchar(128) NULL,
    NOM_LIBRO_EI         nvarchar(255) NULL,
    ARCHIVO_ULTIMA_CARGA nvarchar(500) NULL,
    INCLUIR              nvarchar(10) NULL,
    NOM_COLUMNA          nvarchar(128) NULL,
    TIPO_COLUMNA         nvarchar(20) NULL,
    NUM_COLUMNA_EI       int NULL
);
CREATE TABLE HdrDetImport_Cfg (Usuario nvarchar(128) NULL, Trabajador nvarchar(128) NULL);
CREATE TABLE TRA_CAT_FILE_VIRTUAL (
    ID           int IDENTITY(1,1) PRIMARY KEY,
    CVE_BLOQ     int NULL,
    ID_DOC       int NULL,
    HOJA_TRABAJO nvarchar(128) NULL,
    DES_BLOQ     nvarchar(255) NULL,
    ULT_IMPORT   datetime NULL,
    ULT_ARCHIVO  nvarchar(500) NULL,
    INC_COL      nvarchar(max) NULL,
    NOM_COL      nvarchar(max) NULL,
    TIP_COL      nvarchar(max) NULL,
    KEY_COL      nvarchar(max) NULL,
    ORG_COL      nvarchar(max) NULL
);
CREATE TABLE cca_file_virtual_cnf_data (
    ID                 int IDENTITY(1,1) PRIMARY KEY,
    TEMPLATE_ID        int NULL,
    workSheet_name     nvarchar(128) NULL,
    LAST_FILE_IMPORTED nvarchar(500) NULL,
    INCLUDE_COL        nvarchar(10) NULL,
    COLUMN_COL         nvarchar(128) NULL,
    TYPE_COL           nvarchar(20) NULL,
    KEY_COL            nvarchar(10) NULL,
    ORIGINAL_COL       nvarchar(128) NULL,
    VERSION_ID         int NULL,
    LAST_IMPORT_DATE   datetime NULL
);
CREATE TABLE cca_file_virtual_cnf_data_loc (
    ID                 int IDENTITY(1,1) PRIMARY KEY,
    BOOK_ID            int NULL,
    TEMPLATE_ID        int NULL,
    WORKSHEET_NAME     nvarchar(128) NULL,
    BOOK_NAME          nvarchar(255) NULL,
    LAST_IMPORT_DATE   datetime NULL,
    LAST_FILE_IMPORTED nvarchar(500) NULL,
    INCLUDE_COL        nvarchar(10) NULL,
    COLUMN_COL         nvarchar(128) NULL,
    TYPE_COL           nvarchar(20) NULL,
    KEY_COL            nvarchar(10) NULL,
    ORIGINAL_COL       nvarchar(128) NULL,
    VERSION_ID         int NULL
);
-- Virtual-book connections (CLS_Conf_TransfVirtual) live in schema CPR.
EXEC(N'CREATE SCHEMA CPR');
CREATE TABLE CPR.CatConexionesVirtuales (
    Id              int IDENTITY(1,1) PRIMARY KEY,
    UserId          AS (Id),
    cve_bloq        int NULL,
    Servidor        nvarchar(200) NULL,
    Usuario         nvarchar(100) NULL,
    Contra          nvarchar(100) NULL,
    BaseDatos       nvarchar(128) NULL,
    StoredProcedure nvarchar(128) NULL,
    tabla_vir       nvarchar(128) NULL,
    -- the source table, its key and the file a virtual book is fed from (CLS_Conf_TransfVirtual insert/update/load)
    EsquemaTablaOrigen nvarchar(128) NULL,
    TablaOrigen     nvarchar(128) NULL,
    LlaveTablaOrigen nvarchar(128) NULL,
    TablaEquivalente nvarchar(128) NULL,
    AvanceCEDIS     int NULL,
    UseFile         int NULL,
    FileName        nvarchar(500) NULL,
    WorkSheet       nvarchar(128) NULL,
    Service_Name    nvarchar(128) NULL,
    Protocolo       nvarchar(20) NULL,
    Puerto          nvarchar(10) NULL,
    ProveedorBD     nvarchar(50) NULL
);
-- CRM master catalogues (CLS_CRM_LISTCATALOG, CLS_CRM_LISTMASTERFIELDS): the master list and its fields are the tables
-- the classes name (BookName), found through the extended properties ES_CRM_MASTER / ES_CRM_MASTER_FL.
CREATE TABLE TR_BOOK_CATALOG (Id int IDENTITY(1,1) PRIMARY KEY, ListId int NULL, Book_Id int NULL);
CREATE TABLE CRM02_SISTEMA (Id int IDENTITY(1,1) PRIMARY KEY, List_Id int NULL, List_Reference_Id int NULL, List_Name nvarchar(100) NULL, List_Status int NULL);
EXEC sp_addextendedproperty @name = N'ES_CRM_MASTER', @value = N'1', @level0type = N'SCHEMA', @level0name = N'dbo', @level1type = N'TABLE', @level1name = N'CRM02_SISTEMA';
CREATE TABLE CRM06_SISTEMA (Id int IDENTITY(1,1) PRIMARY KEY, List_Id int NULL, List_Name nvarchar(100) NULL, List_Status int NULL, Field_Name nvarchar(128) NULL);
EXEC sp_addextendedproperty @name = N'ES_CRM_MASTER_FL', @value = N'1', @level0type = N'SCHEMA', @level0name = N'dbo', @level1type = N'TABLE', @level1name = N'CRM06_SISTEMA';
-- Project views (CLS_VIEW.GetProjects)
CREATE TABLE BLP005 (Cve_Titul int NOT NULL PRIMARY KEY, Titulo nvarchar(255) NULL);
CREATE TABLE CPROJECT7 (Cve_Doc int NOT NULL PRIMARY KEY, Bookid int NULL);

-- ============================================================ complementary template controls (InternalBooks CLS_ComplementaryTemplateControls)
CREATE TABLE coen_compcontrols_bd (
    id           int IDENTITY(1,1) PRIMARY KEY,
    name         nvarchar(128) NULL,
    caption      nvarchar(255) NULL,
    control_type int NULL,
    coord_x      int NULL,
    coord_y      int NULL,
    template_id  int NULL,
    page_index   int NULL,
    height       int NULL,
    width        int NULL,
    source_type  int NULL,
    source_id    int NULL,
    tabindex     int NULL,
    baja         nvarchar(50) NULL
);
CREATE TABLE coen_compcontrolrelations (
    id               int IDENTITY(1,1) PRIMARY KEY,
    control_id       int NULL,
    book_sourcefield nvarchar(128) NULL,
    target_prompt    nvarchar(255) NULL,
    fch_alta         datetime NULL,
    autor_alta       nvarchar(50) NULL,
    baja             nvarchar(50) NULL
);

-- ============================================================ local licence and satellites (CHK_NET DataLayer CLS_LocalLicense,
-- CLS_SatelliteDAL): one row of encrypted text (base64) per value.
CREATE TABLE PROCNASALOCALLICENSE (
    LICNID    nvarchar(max) NULL,
    PROJID    nvarchar(max) NULL,
    CLNID     nvarchar(max) NULL,
    CLTYPE    nvarchar(max) NULL,
    XPRDT     nvarchar(max) NULL,
    LSTVRFDT  nvarchar(max) NULL,
    ISLIBRARY nvarchar(max) NULL,
    LICCD     nvarchar(max) NULL,
    LICSTA    nvarchar(max) NULL,
    LICTYP    nvarchar(max) NULL,
    MXPJT     nvarchar(max) NULL,
    MXUSRS    nvarchar(max) NULL,
    PDTCN     nvarchar(max) NULL,
    PRJNM     nvarchar(max) NULL
);
CREATE TABLE Satellite (
    ProgramCode    nvarchar(50) NOT NULL,
    SerialKey      nvarchar(max) NULL,
    CreationDate   datetime NULL,
    IsActive       bit NULL,
    ExpirationDate nvarchar(max) NULL,
    Version        nvarchar(50) NULL
);

-- ============================================================ first-generation books (eBook CLS_BLOQUE, CLS_PLANTILLA,
-- CLS_GridColumnBase, CLS_INTERNALBOOKSTRUCT, CLS_Reportes, CLS_SESS_VARS, CLS_SESS_WS, CLS_TAB_EST, CLS_TEMPLATEFILTERS,
-- CLS_CONFIGIMPORTEXCEL, CTRL_PNLBOOKPROMPTS). CLS_BLOQUE inserts into BLOQUE the columns up to dirFolder.
CREATE TABLE BLOQUE (
    CVE_BLOQ     int IDENTITY(1,1) PRIMARY KEY,
    DES_BLOQ     nvarchar(100) NULL,
    CVE_DOC      int NULL,
    FOL_INIT     int NULL,
    FOL_ACT      int NULL,
    ESTATUS      char(1) NULL,
    ULT_PASW     nvarchar(50) NULL,
    REPORTE      nvarchar(255) NULL,
    BLQXMES      nvarchar(10) NULL,
    REPBLQ       nvarchar(255) NULL,
    PROOPC       nvarchar(255) NULL,
    PAROPC       nvarchar(255) NULL,
    PROOBG       nvarchar(255) NULL,
    PAROBG       nvarchar(255) NULL,
    BOOKVIRTUAL  int NULL,
    AREATRABAJO  bit NULL,
    INTERNO      bit NULL,
    EXCEL        bit NULL,
    partialName1 nvarchar(100) NULL,
    partialName2 nvarchar(100) NULL,
    partialName3 nvarchar(100) NULL,
    partialName4 nvarchar(100) NULL,
    partialName5 nvarchar(100) NULL,
    List_id1     int NULL,
    List_id2     int NULL,
    dirFolder    nvarchar(255) NULL,
    FHA_CREA     datetime NULL DEFAULT (GETDATE()),
    FHA_CIERR    datetime NULL,
    ULT_ACC      datetime NULL,
    TAB_ENC      nvarchar(128) NULL,
    TAB_DET      nvarchar(128) NULL,
    RELATED_FILE nvarchar(255) NULL
);
CREATE TABLE BLOQUEDOC (Id int IDENTITY(1,1) PRIMARY KEY, CVE_BLOQ int NOT NULL, CVE_DOC int NOT NULL);
CREATE TABLE DOCUMENTO (CVE_DOC int IDENTITY(1,1) PRIMARY KEY, DES_DOC nvarchar(255) NULL, TIPO_DOC int NULL);
CREATE TABLE PLANTILLA (CVE_PLANT int IDENTITY(1,1) PRIMARY KEY, DES_PLANT nvarchar(255) NULL, CVE_DOC int NULL);
CREATE TABLE TAB_CPGRAL (
    CVE_CAMPO_GRAL    int IDENTITY(1,1) PRIMARY KEY,
    CVE_DOC           int NULL,
    NAME              nvarchar(128) NULL,
    FIELDNAME         nvarchar(128) NULL,
    TIPO_SEC          nvarchar(10) NULL,
    CONFIG            nvarchar(255) NULL,
    DATAID            int NULL,
    [INDEX]           int NULL,
    FIELDFATHER       nvarchar(128) NULL,
    FILTER            nvarchar(255) NULL,
    BNGFIELDNAME      nvarchar(128) NULL,
    BNGTABLE          int NULL,
    ISKEY             bit NULL,
    ISHIDDEN          bit NULL,
    ISRDONLY          bit NULL,
    ISREQUIRED        bit NULL,
    ISRELATED         bit NULL,
    ISBASEFIELD       bit NULL,
    ISDUPLICATE       bit NULL,
    PASSWORD          bit NULL,
    PASSWORDTABLE     int NULL,
    WEBSERVICE        nvarchar(500) NULL,
    SERIELOGFOLIO     nvarchar(50) NULL,
    ATOMICFUNCTION    nvarchar(10) NULL,
    SPECIALFUNCTION   nvarchar(max) NULL,
    SPECIALVALIDATION nvarchar(max) NULL,
    COMMENTS          nvarchar(max) NULL,
    TITULO_CAMPO      nvarchar(128) NULL,
    ETIQUETA          nvarchar(128) NULL,
    CVE_HLP           int NULL
);
CREATE TABLE CAMPOSPLANTBLOQ (
    ID_CAMPOPLANTBLOQ int IDENTITY(1,1) PRIMARY KEY,
    CVE_DOC           int NULL,
    CVE_BLOQ          int NULL,
    CVE_CAMPO_GRAL    int NULL,
    NOM_CAMPO_BLOQ    nvarchar(128) NULL
);
CREATE TABLE DETCAMPOPLANTBLOQ (
    ID_CAMPOPLANTBLOQ int IDENTITY(1,1) PRIMARY KEY,
    CVE_DOC           int NULL,
    CVE_CAMPO_GRAL    int NULL,
    NOM_CAMPO_BLOQ    nvarchar(128) NULL,
    COL1              int NULL,
    COL2              nvarchar(50) NULL,
    IndexKey          bit NULL
);
CREATE TABLE TAB_ESTRUCTURA (
    ID_DET_CAMPOPLANT int IDENTITY(1,1) PRIMARY KEY,
    CVE_DOC           int NULL,
    NOM_CAMPO         nvarchar(128) NULL,
    NOM_CAMPO_BLOQ    nvarchar(128) NULL,
    TITULO            nvarchar(128) NULL,
    ETIQUETA          nvarchar(128) NULL,
    TABNOM            nvarchar(128) NULL,
    CVE_HLP           int NULL
);
CREATE TABLE TAB_VISTAS (
    Id                int IDENTITY(1,1) PRIMARY KEY,
    CVE_DOC           int NULL,
    DESCRIPTION       nvarchar(255) NULL,
    NAME              nvarchar(128) NULL,
    FIELDNAME         nvarchar(128) NULL,
    TIPO_SEC          nvarchar(10) NULL,
    CONFIG            nvarchar(255) NULL,
    DATAID            int NULL,
    [INDEX]           int NULL,
    FIELDFATHER       nvarchar(128) NULL,
    FILTER            nvarchar(255) NULL,
    BNGFIELDNAME      nvarchar(128) NULL,
    BNGTABLE          int NULL,
    ISKEY             bit NULL,
    ISHIDDEN          bit NULL,
    ISRDONLY          bit NULL,
    ISREQUIRED        bit NULL,
    ISRELATED         bit NULL,
    ISBASEFIELD       bit NULL,
    FORMULA           nvarchar(max) NULL,
    LETTER            nvarchar(10) NULL,
    CALCORDER         int NULL,
    LINKAVISTA        int NULL,
    VALIDATION        nvarchar(255) NULL,
    SERIELOGFOLIO     nvarchar(50) NULL,
    ATOMICFUNCTION    nvarchar(10) NULL,
    SPECIALFUNCTION   nvarchar(max) NULL,
    SPECIALVALIDATION nvarchar(max) NULL,
    COMMENTS          nvarchar(max) NULL
);
-- CLS_PLANTILLA inserts a template without a column list (type, description, last user, panel height, parent, book,
-- status, common template) and finds it again by CVE_DOC.
CREATE TABLE TEMPLATECONF (
    CLAVE_DOC       int IDENTITY(1,1) PRIMARY KEY,
    TIPO_DOC        int NULL,
    DESC_DOC        nvarchar(20) NULL,
    ULT_PASW        nvarchar(50) NULL,
    ALTO_PNLENC     int NULL,
    PLANTILLAPADRE  int NULL,
    CVE_BLOQ        int NULL,
    ESTATUS         char(1) NULL,
    COMMON_TEMPLATE int NULL,
    CVE_DOC         AS (CLAVE_DOC)
);
EXEC(N'CREATE VIEW ENCABEZADO AS SELECT CVE_DOC, DESC_DOC, TIPO_DOC, COMMON_TEMPLATE FROM TEMPLATECONF');
-- CVE_DOC: the template, as CLS_PLANTILLA.deletelog reads it.
CREATE TABLE TEMPLATEENCPAGES (
    Page_ID          int IDENTITY(1,1) PRIMARY KEY,
    TEMPLATEID       int NULL,
    Page_Name        nvarchar(50) NULL,
    Page_Description nvarchar(500) NULL,
    Page_Order       int NULL,
    CVE_DOC          AS (TEMPLATEID)
);
CREATE TABLE HELPFIELD (
    Id         int IDENTITY(1,1) PRIMARY KEY,
    TEMPLATEID int NULL,
    FIELDNAME  nvarchar(128) NULL,
    HELPTEXT   nvarchar(max) NULL,
    TEXTO_AYUDA nvarchar(max) NULL,
    TABID      int NULL
);
CREATE TABLE TMPBLOQ (Id int IDENTITY(1,1) PRIMARY KEY, CVE_BLOQ int NULL, CVE_DOC int NULL);
CREATE TABLE BNG_PLANTILLA (Id int IDENTITY(1,1) PRIMARY KEY, Validacion_BNG_PLANTILLA int NULL);
CREATE TABLE BNG_CAMPO_DATOS (
    Id                                  int IDENTITY(1,1) PRIMARY KEY,
    ID_PLANTILLA                        int NULL,
    TITULO_BNG_CAMPO_DATOS              nvarchar(255) NULL,
    LONGITUD_BNG_CAMPO_DATOS            int NULL,
    WIDTH_BNG_CAMPO_DATOS               int NULL,
    OBLIGATORIO_BNG_CAMPO_DATOS         nvarchar(10) NULL,
    CONFIGURACION_BNG_CAMPO_DATOS       nvarchar(255) NULL,
    CAMPO_PADRE_BNG_CAMPO_DATOS         nvarchar(128) NULL,
    VALIDACION_ESPECIAL_BNG_CAMPO_DATOS nvarchar(max) NULL
);
-- The internal-book structures of the first generation: a document, its header and detail records and the columns
-- of each (dbo.DEFINICTAL splits 'column|type|size,...' into rows).
CREATE TABLE CAT_DOC (CVE_DOC int IDENTITY(1,1) PRIMARY KEY, DESC_DOC nvarchar(255) NULL);
CREATE TABLE STC_CAM_DOC (
    Id      int IDENTITY(1,1) PRIMARY KEY,
    CVE_DOC int NOT NULL,
    CVE_CAM nvarchar(128) NOT NULL,
    NOM_PRO nvarchar(50) NULL,
    TAM_PRO nvarchar(10) NULL
);
CREATE TABLE ENC_DOC (Id int IDENTITY(1,1) PRIMARY KEY, CVE_DOC int NULL, CVE_BLOQ int NULL);
CREATE TABLE DET_DOC (
    Id        int IDENTITY(1,1) PRIMARY KEY,
    CVE_DOC   int NULL,
    CVE_BLOQ  int NULL,
    CVE_CAM   int NULL,
    SEQ       int NULL,
    DESC_TRAB nvarchar(255) NULL,
    MUL       int NULL
);
CREATE TABLE adm_reportes (
    id              int IDENTITY(1,1) PRIMARY KEY,
    nombre          nvarchar(128) NULL,
    consulta_1      nvarchar(4000) NULL,
    consulta_2      nvarchar(4000) NULL,
    consulta_3      nvarchar(4000) NULL,
    basico          bit NULL,
    query_Sel       nvarchar(4000) NULL,
    query_from      nvarchar(4000) NULL,
    query_where     nvarchar(4000) NULL,
    esReporteX      int NULL,
    es_tablero      int NULL,
    sp_name         nvarchar(128) NULL,
    estatus         nvarchar(20) NULL,
    common_template nvarchar(10) NULL
);
CREATE TABLE adm_reporte_variable (
    Id         int IDENTITY(1,1) PRIMARY KEY,
    id_reporte int NOT NULL,
    variable   nvarchar(128) NULL,
    valor      nvarchar(255) NULL
);
CREATE TABLE VARS (
    Id          int IDENTITY(1,1) PRIMARY KEY,
    IdSession   nvarchar(50) NULL,
    Usuario     nvarchar(10) NULL,
    VarName     nvarchar(128) NULL,
    VarValue    nvarchar(max) NULL,
    DateCreated datetime NULL DEFAULT (GETDATE())
);
CREATE TABLE VARS_CONS_WS (
    Id              int IDENTITY(1,1) PRIMARY KEY,
    WSReport_Id     nvarchar(50) NULL,
    Usuario         nvarchar(10) NULL,
    SQLFilter1      nvarchar(4000) NULL,
    SQLFilter2      nvarchar(4000) NULL,
    SQLFilter3      nvarchar(4000) NULL,
    SQLStmt1        nvarchar(4000) NULL,
    SQLStmt2        nvarchar(4000) NULL,
    SQLStmt3        nvarchar(4000) NULL,
    ActualPrompts   nvarchar(max) NULL,
    FilterSelection nvarchar(max) NULL,
    AditionalInfo1  nvarchar(max) NULL,
    AditionalInfo2  nvarchar(max) NULL,
    AditionalInfo3  nvarchar(max) NULL
);
CREATE TABLE bck_tab_est (
    tab_id   int IDENTITY(1,1) PRIMARY KEY,
    CLAVE    nvarchar(50) NULL,
    DESCRIP  nvarchar(255) NULL,
    TABNOM   nvarchar(128) NULL,
    CAMPO1   nvarchar(128) NULL,
    CAMPO2   nvarchar(128) NULL,
    CAMPO3   nvarchar(128) NULL,
    CAMPO4   nvarchar(128) NULL,
    HEADER1  nvarchar(100) NULL,
    HEADER2  nvarchar(100) NULL,
    HEADER3  nvarchar(100) NULL,
    HEADER4  nvarchar(100) NULL,
    BLQMULTI int NULL,
    STATUS   char(1) NULL
);
CREATE TABLE bck_coleccion (Id int IDENTITY(1,1) PRIMARY KEY, ID1 int NULL, VALOR nvarchar(255) NULL);
CREATE TABLE bck_lib_b (Id int IDENTITY(1,1) PRIMARY KEY, ID1 int NULL, CVE_BLOQ int NULL);
CREATE TABLE BOOKS_CONTROL (Id int IDENTITY(1,1) PRIMARY KEY, BOOKID int NULL, TEMPLATE nvarchar(50) NULL, BOOKENC nvarchar(128) NULL);
CREATE TABLE CORESIS_CAT_LIBROS (ID_BOOK int IDENTITY(1,1) PRIMARY KEY, NAME_BOOK nvarchar(128) NULL);
CREATE TABLE TAB_cf1622 (ID int IDENTITY(1,1) PRIMARY KEY, NOMBR nvarchar(128) NULL);

-- ============================================================ CFDI (apiTaldedorCore CLS_gComprobantesBAL)
-- The header table of the CFDI book (gComprobantes) that the _api_getCfdis* procedures read: the fixed columns of a
-- book header table, the 36 *SAT columns of CLS_gComprobantes_Info.FieldNames and the CFDI's complement and XML.
CREATE TABLE bloqenc_gComprobantes (
    CVE_ENC numeric(9) IDENTITY(1,1) PRIMARY KEY,
    CVE_BLOQ numeric(9) NULL,
    NUM_DOC numeric(9) NULL,
    FHA_ALTA datetime NULL DEFAULT (getdate()),
    FHA_CAMBIO datetime NULL,
    USUARIO nvarchar(50) NULL,
    ULTIMOUSR nvarchar(50) NULL,
    ACTUALIZADO bit NULL,
    NUMDOCPADRE numeric(9) NULL DEFAULT (0),
    BLQPADRE numeric(9) NULL DEFAULT (0),
    CONT_ENC int NULL DEFAULT (1),
    ELIMINADO bit NULL DEFAULT (0),
    FHA_BAJA datetime NULL,
    USR_BAJA nvarchar(50) NULL,
    OrigenSAT nvarchar(10) NULL,                -- '0' issued (customers), '1' received (suppliers), '2' issued, other
    TipoComprobanteSAT nvarchar(10) NULL,       -- I, E, T, N (payroll), P (payment)
    SerieSAT nvarchar(25) NULL,
    FolioSAT nvarchar(40) NULL,
    UUIDSAT nvarchar(36) NULL,
    FechaPagoSAT datetime NULL,
    FechaFacturacionSAT datetime NULL,
    FechaTimbradoSAT datetime NULL,
    DescuentoSAT float NULL,
    IvaSAT float NULL,
    SubtotalSAT float NULL,
    TotalSAT float NULL,
    ISHImporteSAT float NULL,
    ISHPorcentajeSAT float NULL,
    MontoPagoSAT float NULL,
    MonedaSAT nvarchar(10) NULL,
    TipoCambioSAT float NULL,
    RFCEmisorSAT nvarchar(13) NULL,
    RazonSocialEmisorSAT nvarchar(255) NULL,
    RFCReceptorSAT nvarchar(13) NULL,
    RazonSocialReceptorSAT nvarchar(255) NULL,
    VersionSAT nvarchar(10) NULL,
    MetodoDePagoSAT nvarchar(10) NULL,
    CondicionesDePagoSAT nvarchar(255) NULL,
    FormaDePagoSAT nvarchar(10) NULL,
    CfdiRelacionadoUUIDSAT nvarchar(36) NULL,
    TipoRelacionSAT nvarchar(10) NULL,
    ReceptorResidenciafiscalSAT nvarchar(10) NULL,
    ReceptorNumRegIdTribSAT nvarchar(40) NULL,
    ReceptorUsoCFDISAT nvarchar(10) NULL,
    InformacionSAT nvarchar(max) NULL,
    PeriodicidadPagoSAT nvarchar(10) NULL,
    AcuseCanceladoSAT nvarchar(max) NULL,
    EmisorPaisSAT nvarchar(10) NULL,
    SATNoCertificadoSAT nvarchar(20) NULL,
    EstatusSAT nvarchar(20) NULL,               -- 'Vigente' / 'Cancelado'
    sComplemento nvarchar(max) NULL,            -- the CFDI's complement (nomina, pagos) as XML text
    FileXML nvarchar(max) NULL                  -- the stamped CFDI
);

-- ============================================================ seeds
-- The general section of each template type (CLS_TemplateInfo.eType); CheckRelatedBookStruct copies it into
-- dtic_grl_tpl for every template of that type.
INSERT INTO dtic_sec_tpl (Tipo_Plant, Nombre, Long_reg) VALUES (1, N'classic', NULL);
INSERT INTO dtic_sec_tpl (Tipo_Plant, Nombre, Long_reg) VALUES (2, N'InternalBook', NULL);
INSERT INTO dtic_sec_tpl (Tipo_Plant, Nombre, Long_reg) VALUES (3, N'WorkSpace', NULL);
INSERT INTO dtic_sec_tpl (Tipo_Plant, Nombre, Long_reg) VALUES (4, N'BookStructure', NULL);
INSERT INTO dtic_sec_tpl (Tipo_Plant, Nombre, Long_reg) VALUES (5, N'User', NULL);
-- The CFDI book, whose header table is bloqenc_gComprobantes (apiTaldedorCore GCOMPROBANTES_TABLENAME).
INSERT INTO CL_LIBROS (Nombre, Descripcion, Status, TablaEncabezado) VALUES (N'gComprobantes', N'Comprobantes fiscales (CFDI)', N'ACTIVO', N'bloqenc_gComprobantes');
