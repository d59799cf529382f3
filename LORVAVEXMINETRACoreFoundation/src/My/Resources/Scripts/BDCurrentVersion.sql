-- eBook (System) database at its current version: the procedures and functions the eBook engine calls, made anew on
-- every verification (CHK_NET CLS_Project.EbookVerificationScript, Constant.BDCurrentVersion), so a database made by an
-- earlier version gets them too. One batch: each object is dropped when present and made again through EXEC.

-- ---------------------------------------------------------------- the columns of a template's book tables (CLS_MAESTRA)
-- Every field of template @Cve_Doc (DOC_GRL01, Doc_Num03, DOC_CVE02) gets its row in catalogos.dbo.dic_datos (id_ref =
-- nom_tabla = the template id), from which CLS_MAESTRA.CreateTabEnc/CreateTabDet make the columns of a book's header and
-- detail tables: nom_col the field's name as a column name in brackets (CreateTabEnc writes it into CREATE TABLE as it is),
-- tipo_col C text (tamano its length), D date, R decimal, I yes/no, N number, C key. A field named as one of the fixed
-- columns (CLS_MAESTRA.sqlEncCreateFields/sqlDetCreateFields) is kept in that column. The tables of the template's books
-- that exist already get the columns they lack. Called where the fields are saved.
IF OBJECT_ID(N'MINETRA_CORE_CFG_DOCS_DIC_DATOS') IS NOT NULL DROP PROCEDURE MINETRA_CORE_CFG_DOCS_DIC_DATOS;
EXEC(N'CREATE PROCEDURE MINETRA_CORE_CFG_DOCS_DIC_DATOS @Cve_Doc int
AS
BEGIN
    SET NOCOUNT ON;
    DECLARE @Ref nvarchar(20) = CAST(@Cve_Doc AS nvarchar(20));
    INSERT INTO catalogos.dbo.dic_datos (nom_col, tipo_col, tamano, id_ref, nom_tabla)
    SELECT QUOTENAME(f.Nombre), MIN(f.Tipo), MAX(f.Tamano), @Cve_Doc, @Ref
      FROM (SELECT LTRIM(RTRIM(Nombre)) AS Nombre, CASE F_Obs WHEN ''1'' THEN ''D'' WHEN ''2'' THEN ''R'' WHEN ''3'' THEN ''I'' ELSE ''C'' END AS Tipo,
                   CASE WHEN Longitud > 0 THEN Longitud ELSE 50 END AS Tamano
              FROM DOC_GRL01 WHERE Cve_Doc = @Cve_Doc
            UNION ALL SELECT LTRIM(RTRIM(Nombre)), ''N'', 0 FROM Doc_Num03 WHERE Cve_Doc = @Cve_Doc
            UNION ALL SELECT LTRIM(RTRIM(FieldName)), ''C'', 50 FROM DOC_CVE02 WHERE TemplateID = @Cve_Doc) f
     WHERE ISNULL(f.Nombre, N'''') <> N''''
       AND f.Nombre NOT IN (N''CVE_ENC'', N''IdReg'', N''CVE_BLOQ'', N''NUM_DOC'', N''FHA_ALTA'', N''FHA_CAMBIO'', N''USUARIO'', N''ULTIMOUSR'', N''ACTUALIZADO'',
                            N''NUMDOCPADRE'', N''BLQPADRE'', N''CONT_ENC'', N''ELIMINADO'', N''FHA_BAJA'', N''USR_BAJA'', N''Deleted'', N''DeletedAt'', N''CLS_deleted'', N''ConsecNumber'',
                            N''idDet'', N''CONT_DET'')
       AND NOT EXISTS (SELECT 1 FROM catalogos.dbo.dic_datos d WHERE d.id_ref = @Cve_Doc AND d.nom_tabla = @Ref AND d.nom_col = QUOTENAME(f.Nombre))
     GROUP BY f.Nombre;

    DECLARE @Table nvarchar(128), @Column nvarchar(260), @Type nvarchar(30), @Sql nvarchar(max);
    DECLARE Columnas CURSOR LOCAL FOR
        SELECT t.nombre, d.nom_col,
               CASE d.tipo_col WHEN ''N'' THEN N''numeric'' WHEN ''I'' THEN N''int'' WHEN ''D'' THEN N''datetime'' WHEN ''R'' THEN N''float''
                    ELSE N''char('' + CAST(CASE WHEN d.tamano > 4000 THEN 4000 ELSE d.tamano END AS nvarchar(10)) + N'')'' END
          FROM (SELECT e.nombre FROM ebook_documentos_capturados_enc e JOIN CL_LIBROS l ON l.Id = e.id WHERE l.ConfPlantillasId = @Cve_Doc
                UNION SELECT e.nombre FROM ebook_documentos_capturados_details e JOIN CL_LIBROS l ON l.Id = e.id WHERE l.ConfPlantillasId = @Cve_Doc) t
          JOIN INFORMATION_SCHEMA.TABLES i ON i.TABLE_NAME = t.nombre
          JOIN catalogos.dbo.dic_datos d ON d.id_ref = @Cve_Doc AND d.nom_tabla = @Ref
         WHERE NOT EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.COLUMNS c WHERE c.TABLE_NAME = t.nombre AND c.COLUMN_NAME = SUBSTRING(d.nom_col, 2, LEN(d.nom_col) - 2));
    OPEN Columnas;
    FETCH NEXT FROM Columnas INTO @Table, @Column, @Type;
    WHILE @@FETCH_STATUS = 0
    BEGIN
        SET @Sql = N''ALTER TABLE '' + QUOTENAME(@Table) + N'' ADD '' + @Column + N'' '' + @Type;
        EXEC(@Sql);
        FETCH NEXT FROM Columnas INTO @Table, @Column, @Type;
    END
    CLOSE Columnas;
    DEALLOCATE Columnas;
END');

-- ---------------------------------------------------------------- text and date fields of a template (CLS_DOC_GRL01)
-- Arguments in DOC_GRL01's column order; returns the new Id_Dato01.
IF OBJECT_ID(N'MINETRA_CORE_CFG_DOCS_GRL01_INSERT') IS NOT NULL DROP PROCEDURE MINETRA_CORE_CFG_DOCS_GRL01_INSERT;
EXEC(N'CREATE PROCEDURE MINETRA_CORE_CFG_DOCS_GRL01_INSERT
    @Cve_Doc int, @Dato_Gen nvarchar(255), @F_Obs nvarchar(10), @C_Dato int, @O_Dato nvarchar(10), @Coord_X smallint,
    @Coord_Y smallint, @Tipo_Sec nvarchar(10), @Longitud smallint, @Idx_Tab smallint, @Width smallint, @Nom_Col nvarchar(255),
    @Cmp_Padre nvarchar(255), @Cmp_Filtro nvarchar(255), @Plantilla int, @Cmp_Binding nvarchar(255), @Llave nvarchar(10),
    @Tab_Bng int, @Oculto nvarchar(10), @Unico nvarchar(10), @Multiple nvarchar(10), @SoloLectura nvarchar(10),
    @CmpBase nvarchar(10), @Rel_Def nvarchar(10), @Nombre nvarchar(255), @Documentacion nvarchar(max),
    @ValidacionEsp nvarchar(max), @FuncionEsp nvarchar(max), @FuncionAutomatica nvarchar(10), @DefValue nvarchar(500),
    @HourType bit, @Multilinea bit, @Field_is_Email smallint, @Page_Index int, @EnvironmentVariable int,
    @DisplayFormat nvarchar(100), @ActualizaChecka nvarchar(10), @FunctionInParameters nvarchar(max),
    @FunctionOutParameters nvarchar(max)
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO DOC_GRL01 (Cve_Doc, Dato_Gen, F_Obs, C_Dato, O_Dato, Coord_X, Coord_Y, Tipo_Sec, Longitud, Idx_Tab, Width,
        Nom_Col, Cmp_Padre, Cmp_Filtro, Plantilla, Cmp_Binding, Llave, Tab_Bng, Oculto, Unico, Multiple, SoloLectura, CmpBase,
        Rel_Def, Nombre, Documentacion, ValidacionEsp, FuncionEsp, FuncionAutomatica, DefValue, HourType, Multilinea,
        Field_is_Email, Page_Index, EnvironmentVariable, DisplayFormat, ActualizaChecka, FunctionInParameters, FunctionOutParameters)
    VALUES (@Cve_Doc, @Dato_Gen, @F_Obs, @C_Dato, @O_Dato, @Coord_X, @Coord_Y, @Tipo_Sec, @Longitud, @Idx_Tab, @Width,
        @Nom_Col, @Cmp_Padre, @Cmp_Filtro, @Plantilla, @Cmp_Binding, @Llave, @Tab_Bng, @Oculto, @Unico, @Multiple, @SoloLectura,
        @CmpBase, @Rel_Def, @Nombre, @Documentacion, @ValidacionEsp, @FuncionEsp, @FuncionAutomatica, @DefValue, @HourType,
        @Multilinea, @Field_is_Email, @Page_Index, @EnvironmentVariable, @DisplayFormat, @ActualizaChecka,
        @FunctionInParameters, @FunctionOutParameters);
    SELECT CAST(SCOPE_IDENTITY() AS int);
END');

-- The same values without ActualizaChecka, then the field: its Id_Dato01, or its template, section and name.
-- Returns the rows changed.
IF OBJECT_ID(N'MINETRA_CORE_CFG_DOCS_GRL01_UPDATE') IS NOT NULL DROP PROCEDURE MINETRA_CORE_CFG_DOCS_GRL01_UPDATE;
EXEC(N'CREATE PROCEDURE MINETRA_CORE_CFG_DOCS_GRL01_UPDATE
    @Cve_Doc int, @Dato_Gen nvarchar(255), @F_Obs nvarchar(10), @C_Dato int, @O_Dato nvarchar(10), @Coord_X smallint,
    @Coord_Y smallint, @Tipo_Sec nvarchar(10), @Longitud smallint, @Idx_Tab smallint, @Width smallint, @Nom_Col nvarchar(255),
    @Cmp_Padre nvarchar(255), @Cmp_Filtro nvarchar(255), @Plantilla int, @Cmp_Binding nvarchar(255), @Llave nvarchar(10),
    @Tab_Bng int, @Oculto nvarchar(10), @Unico nvarchar(10), @Multiple nvarchar(10), @SoloLectura nvarchar(10),
    @CmpBase nvarchar(10), @Rel_Def nvarchar(10), @Nombre nvarchar(255), @Documentacion nvarchar(max),
    @ValidacionEsp nvarchar(max), @FuncionEsp nvarchar(max), @FuncionAutomatica nvarchar(10), @DefValue nvarchar(500),
    @HourType bit, @Multilinea bit, @Field_is_Email smallint, @Page_Index int, @EnvironmentVariable int,
    @DisplayFormat nvarchar(100), @FunctionInParameters nvarchar(max), @FunctionOutParameters nvarchar(max),
    @Id int, @SectionType nvarchar(10) = NULL, @FieldName nvarchar(255) = NULL
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE DOC_GRL01 SET Cve_Doc = @Cve_Doc, Dato_Gen = @Dato_Gen, F_Obs = @F_Obs, C_Dato = @C_Dato, O_Dato = @O_Dato,
        Coord_X = @Coord_X, Coord_Y = @Coord_Y, Tipo_Sec = @Tipo_Sec, Longitud = @Longitud, Idx_Tab = @Idx_Tab, Width = @Width,
        Nom_Col = @Nom_Col, Cmp_Padre = @Cmp_Padre, Cmp_Filtro = @Cmp_Filtro, Plantilla = @Plantilla, Cmp_Binding = @Cmp_Binding,
        Llave = @Llave, Tab_Bng = @Tab_Bng, Oculto = @Oculto, Unico = @Unico, Multiple = @Multiple, SoloLectura = @SoloLectura,
        CmpBase = @CmpBase, Rel_Def = @Rel_Def, Nombre = @Nombre, Documentacion = @Documentacion, ValidacionEsp = @ValidacionEsp,
        FuncionEsp = @FuncionEsp, FuncionAutomatica = @FuncionAutomatica, DefValue = @DefValue, HourType = @HourType,
        Multilinea = @Multilinea, Field_is_Email = @Field_is_Email, Page_Index = @Page_Index,
        EnvironmentVariable = @EnvironmentVariable, DisplayFormat = @DisplayFormat,
        FunctionInParameters = @FunctionInParameters, FunctionOutParameters = @FunctionOutParameters
     WHERE (@SectionType IS NULL AND Id_Dato01 = @Id)
        OR (@SectionType IS NOT NULL AND Cve_Doc = @Id AND Tipo_Sec = @SectionType AND Nombre = @FieldName);
    SELECT @@ROWCOUNT;
END');

IF OBJECT_ID(N'MINETRA_CORE_CFG_DOCS_GRL01_DELETE') IS NOT NULL DROP PROCEDURE MINETRA_CORE_CFG_DOCS_GRL01_DELETE;
EXEC(N'CREATE PROCEDURE MINETRA_CORE_CFG_DOCS_GRL01_DELETE @Id_Dato01 int
AS
BEGIN
    SET NOCOUNT ON;
    DELETE FROM DOC_GRL01 WHERE Id_Dato01 = @Id_Dato01;
    SELECT @@ROWCOUNT;
END');

IF OBJECT_ID(N'MINETRA_CORE_CFG_DOCS_GRL01_BY_PK') IS NOT NULL DROP PROCEDURE MINETRA_CORE_CFG_DOCS_GRL01_BY_PK;
EXEC(N'CREATE PROCEDURE MINETRA_CORE_CFG_DOCS_GRL01_BY_PK @Id_Dato01 int
AS
BEGIN
    SET NOCOUNT ON;
    SELECT * FROM DOC_GRL01 WHERE Id_Dato01 = @Id_Dato01;
END');

-- The fields that meet a condition (CLS_DOC_GRL01.FindBy builds it: "WHERE Tipo_Sec = 'E' AND ..."); all without one.
IF OBJECT_ID(N'MINETRA_CORE_CFG_DOCS_GRL01_FINDBY') IS NOT NULL DROP PROCEDURE MINETRA_CORE_CFG_DOCS_GRL01_FINDBY;
EXEC(N'CREATE PROCEDURE MINETRA_CORE_CFG_DOCS_GRL01_FINDBY @Condicion nvarchar(max) = NULL
AS
BEGIN
    SET NOCOUNT ON;
    DECLARE @Sql nvarchar(max) = N''SELECT * FROM DOC_GRL01 '' + ISNULL(@Condicion, N'''');
    EXEC(@Sql);
END');

-- The same search for a help list: the columns CLS_DOC_GRL01.SimpleHelp_FindBy reads.
IF OBJECT_ID(N'MINETRA_CORE_CFG_DOCS_GRL01_HELP_FINDBY') IS NOT NULL DROP PROCEDURE MINETRA_CORE_CFG_DOCS_GRL01_HELP_FINDBY;
EXEC(N'CREATE PROCEDURE MINETRA_CORE_CFG_DOCS_GRL01_HELP_FINDBY @Condicion nvarchar(max) = NULL
AS
BEGIN
    SET NOCOUNT ON;
    DECLARE @Sql nvarchar(max) = N''SELECT Id_Dato01, Dato_Gen, Nombre, Tipo_Sec, Idx_Tab, F_Obs, Multiple FROM DOC_GRL01 '' + ISNULL(@Condicion, N'''');
    EXEC(@Sql);
END');

-- ---------------------------------------------------------------- templates (CLS_CONF_DOC.Delete / DeleteLogic)
-- A template and everything hanging from it.
IF OBJECT_ID(N'SP_TB_CONF_REL_DS_doc_delete_record') IS NOT NULL DROP PROCEDURE SP_TB_CONF_REL_DS_doc_delete_record;
EXEC(N'CREATE PROCEDURE SP_TB_CONF_REL_DS_doc_delete_record @Cve_Doc int
AS
BEGIN
    SET NOCOUNT ON;
    DELETE FROM DOC_GRL01 WHERE Cve_Doc = @Cve_Doc;
    DELETE FROM Doc_Num03 WHERE Cve_Doc = @Cve_Doc;
    DELETE FROM DOC_CVE02 WHERE TemplateID = @Cve_Doc;
    DELETE FROM dtic_grl_tpl WHERE cve_doc = @Cve_Doc;
    DELETE FROM dtic_sch_bloq WHERE cve_doc = @Cve_Doc;
    DELETE FROM TB_CONF_DOC WHERE Cve_Doc = @Cve_Doc;
    SELECT @@ROWCOUNT;
END');

-- A template marked inactive; its fields stay.
IF OBJECT_ID(N'SP_TB_CONF_REL_DS_doc_delete_record_logic') IS NOT NULL DROP PROCEDURE SP_TB_CONF_REL_DS_doc_delete_record_logic;
EXEC(N'CREATE PROCEDURE SP_TB_CONF_REL_DS_doc_delete_record_logic @Cve_Doc int
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE TB_CONF_DOC SET Estatus = ''I'', Ult_Acc = GETDATE() WHERE Cve_Doc = @Cve_Doc;
    SELECT @@ROWCOUNT;
END');

-- ---------------------------------------------------------------- book tables (CLS_MAESTRA)
-- ChangeBookId: the header tables of the project (comma list, as text and quoted) and, when given, the book whose records
-- move to a new book id: every listed table's rows of that book get CVE_BLOQ = @NewBookId. Returns 1.
IF OBJECT_ID(N'usp_Change_BookId') IS NOT NULL DROP PROCEDURE usp_Change_BookId;
EXEC(N'CREATE PROCEDURE usp_Change_BookId @Tablas nvarchar(max), @TablasCitadas nvarchar(max), @Lista nvarchar(max),
    @BookName nvarchar(100) = NULL, @NewBookId int = NULL
AS
BEGIN
    SET NOCOUNT ON;
    DECLARE @OldBookId int = (SELECT MIN(Id) FROM CL_LIBROS WHERE Nombre = @BookName);
    DECLARE @Rest nvarchar(max) = @Lista + N'','';
    DECLARE @Table nvarchar(128), @Pos int, @Sql nvarchar(max);
    IF @OldBookId IS NOT NULL AND @NewBookId IS NOT NULL
    BEGIN
        SET @Pos = CHARINDEX(N'','', @Rest);
        WHILE @Pos > 0
        BEGIN
            SET @Table = LTRIM(RTRIM(SUBSTRING(@Rest, 1, @Pos - 1)));
            SET @Rest = SUBSTRING(@Rest, @Pos + 1, LEN(@Rest));
            IF @Table <> N'''' AND OBJECT_ID(@Table) IS NOT NULL
            BEGIN
                SET @Sql = N''UPDATE '' + QUOTENAME(@Table) + N'' SET CVE_BLOQ = '' + CAST(@NewBookId AS nvarchar(20))
                         + N'' WHERE CVE_BLOQ = '' + CAST(@OldBookId AS nvarchar(20));
                EXEC(@Sql);
            END
            SET @Pos = CHARINDEX(N'','', @Rest);
        END
    END
    SELECT 1;
END');

-- RestoreBookHeaderTableName: the book's header and detail tables get back the names made from its id
-- (bloqenc_<id>, bloqdet_<id>), and the book points at them. Returns 1.
IF OBJECT_ID(N'usp_Restore_table_Name') IS NOT NULL DROP PROCEDURE usp_Restore_table_Name;
EXEC(N'CREATE PROCEDURE usp_Restore_table_Name @HeaderTable nvarchar(128), @DetailTable nvarchar(128), @NewNameId int
AS
BEGIN
    SET NOCOUNT ON;
    DECLARE @NewHeader nvarchar(128) = N''bloqenc_'' + CAST(@NewNameId AS nvarchar(20));
    DECLARE @NewDetail nvarchar(128) = N''bloqdet_'' + CAST(@NewNameId AS nvarchar(20));
    IF OBJECT_ID(@HeaderTable) IS NOT NULL AND OBJECT_ID(@NewHeader) IS NULL EXEC sp_rename @HeaderTable, @NewHeader;
    IF OBJECT_ID(@DetailTable) IS NOT NULL AND OBJECT_ID(@NewDetail) IS NULL EXEC sp_rename @DetailTable, @NewDetail;
    UPDATE CL_LIBROS SET TablaEncabezado = @NewHeader, TablaDetalle = @NewDetail
     WHERE TablaEncabezado = @HeaderTable OR Id = @NewNameId;
    SELECT 1;
END');

-- ---------------------------------------------------------------- reports (CLS_Conf_ReportesDAL.GetSimpleHelpTable)
IF OBJECT_ID(N'usp_RPT_CNF_REPORTES_GET_SIMPLE_HELP') IS NOT NULL DROP PROCEDURE usp_RPT_CNF_REPORTES_GET_SIMPLE_HELP;
EXEC(N'CREATE PROCEDURE usp_RPT_CNF_REPORTES_GET_SIMPLE_HELP
AS
BEGIN
    SET NOCOUNT ON;
    SELECT Id_Reporte AS ID, REPORTE AS Nombre, Descripcion FROM CNF_REPORTES WHERE IsActive = ''1'' ORDER BY REPORTE;
END');

-- ---------------------------------------------------------------- file fields (CLS_FileFieldAttachmentDAO); returns the new Id.
IF OBJECT_ID(N'Proc_CGA_EBK_File_Field_Attachment_Insert') IS NOT NULL DROP PROCEDURE Proc_CGA_EBK_File_Field_Attachment_Insert;
EXEC(N'CREATE PROCEDURE Proc_CGA_EBK_File_Field_Attachment_Insert
    @FileName nvarchar(255), @FileSize real, @FileData varbinary(max), @ContentType nvarchar(30), @BookId int,
    @SectionType char(1), @RowId int, @FieldName nvarchar(50), @UserInitials nvarchar(6)
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO EBK_File_Field_Attachment (FileName, FileSize, FileData, ContentType, BookId, SectionType, RowId, FieldName, UserInitials, UploadDate)
    VALUES (@FileName, @FileSize, @FileData, @ContentType, @BookId, @SectionType, @RowId, @FieldName, @UserInitials, GETDATE());
    SELECT CAST(SCOPE_IDENTITY() AS int);
END');

-- ---------------------------------------------------------------- relational ids of the field designer (CLS_IDRELACIONAL)
IF OBJECT_ID(N'BookELE_1_ID_RELACIONAL_eBook_GUARDAR_') IS NOT NULL DROP PROCEDURE BookELE_1_ID_RELACIONAL_eBook_GUARDAR_;
EXEC(N'CREATE PROCEDURE BookELE_1_ID_RELACIONAL_eBook_GUARDAR_ @CVE_BLOQ int, @NUM_DOC int
AS
BEGIN
    SET NOCOUNT ON;
    IF NOT EXISTS (SELECT 1 FROM ID_RELACIONAL_eBook WHERE CVE_BLOQ = @CVE_BLOQ AND NUM_DOC = @NUM_DOC)
        INSERT INTO ID_RELACIONAL_eBook (CVE_BLOQ, NUM_DOC) VALUES (@CVE_BLOQ, @NUM_DOC);
END');
IF OBJECT_ID(N'BookELE_1_ID_RELACIONAL_eBook_ACTUALIZAR_') IS NOT NULL DROP PROCEDURE BookELE_1_ID_RELACIONAL_eBook_ACTUALIZAR_;
EXEC(N'CREATE PROCEDURE BookELE_1_ID_RELACIONAL_eBook_ACTUALIZAR_ @CVE_ID_REL int, @NUM_DOC int, @CVE_ENC int
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE ID_RELACIONAL_eBook SET CVE_ENC = @CVE_ENC WHERE CVE_BLOQ = @CVE_ID_REL AND NUM_DOC = @NUM_DOC;
END');

-- ---------------------------------------------------------------- accounts (DefaultBooks CLS_CuentaContableBAL.VerifyCuentasContables, CLS_DB)
-- The accounts of the accounting catalogue (book eCuentaContable) whose code is @MatchName or starts with it, down to
-- level @ConsultaNivel, as Cve_Cta_Contable; @FilterName, @FilterValue and @MatchValue are the column, value and level
-- the caller filters by, kept as it passes them.
IF OBJECT_ID(N'spActCtasBan') IS NOT NULL DROP PROCEDURE spActCtasBan;
EXEC(N'CREATE PROCEDURE spActCtasBan @FilterName nvarchar(128), @FilterValue int, @MatchName nvarchar(50), @MatchValue int, @ConsultaNivel int
AS
BEGIN
    SET NOCOUNT ON;
    DECLARE @Table nvarchar(128) = (SELECT TOP 1 nombre FROM ebook_documentos_capturados_enc WHERE nom_tabla = N''eCuentaContable'');
    IF @Table IS NULL OR OBJECT_ID(@Table) IS NULL
    BEGIN
        SELECT CAST(NULL AS nvarchar(50)) AS Cve_Cta_Contable WHERE 1 = 0;
        RETURN;
    END
    DECLARE @Sql nvarchar(max) = N''SELECT CveCtaContable AS Cve_Cta_Contable FROM '' + QUOTENAME(@Table)
        + N'' WHERE LEFT(CveCtaContable, LEN(@Match)) = @Match AND ISNULL(NivelSum, 0) <= @Nivel AND ISNULL(ELIMINADO, 0) = 0 ORDER BY CveCtaContable'';
    EXEC sp_executesql @Sql, N''@Match nvarchar(50), @Nivel int'', @Match = @MatchName, @Nivel = @ConsultaNivel;
END');

-- ---------------------------------------------------------------- functions
-- CLS_INTERNALBOOKSTRUCT: 'COLUMN|type|size,COLUMN|type|size' as rows (CVE_CAM, NOM_PRO, TAM_PRO).
IF OBJECT_ID(N'dbo.DEFINICTAL') IS NOT NULL DROP FUNCTION dbo.DEFINICTAL;
EXEC(N'CREATE FUNCTION dbo.DEFINICTAL (@Lista nvarchar(max))
RETURNS @Campos TABLE (CVE_CAM nvarchar(128), NOM_PRO nvarchar(50), TAM_PRO nvarchar(10))
AS
BEGIN
    DECLARE @Rest nvarchar(max) = @Lista + N'','';
    DECLARE @Item nvarchar(400), @Pos int, @P1 int, @P2 int;
    SET @Pos = CHARINDEX(N'','', @Rest);
    WHILE @Pos > 0
    BEGIN
        SET @Item = SUBSTRING(@Rest, 1, @Pos - 1);
        SET @Rest = SUBSTRING(@Rest, @Pos + 1, LEN(@Rest));
        SET @P1 = CHARINDEX(N''|'', @Item);
        SET @P2 = CHARINDEX(N''|'', @Item, @P1 + 1);
        IF @P1 > 0 AND @P2 > 0
            INSERT INTO @Campos (CVE_CAM, NOM_PRO, TAM_PRO)
            VALUES (SUBSTRING(@Item, 1, @P1 - 1), SUBSTRING(@Item, @P1 + 1, @P2 - @P1 - 1), SUBSTRING(@Item, @P2 + 1, LEN(@Item)));
        SET @Pos = CHARINDEX(N'','', @Rest);
    END
    RETURN;
END');

-- CLS_EFCONF20: the table a dashboard's workspace book sums up (its header table; each user has a copy named after it
-- and the user's initials).
IF OBJECT_ID(N'dbo.GetBaseSummarizingStoredProcedure') IS NOT NULL DROP FUNCTION dbo.GetBaseSummarizingStoredProcedure;
EXEC(N'CREATE FUNCTION dbo.GetBaseSummarizingStoredProcedure (@BookId int) RETURNS nvarchar(128)
AS
BEGIN
    RETURN (SELECT TOP 1 nombre FROM ebook_documentos_capturados_enc WHERE id = @BookId);
END');

-- ---------------------------------------------------------------- the first-generation field designer (eBook CLS_ControlBase)
-- spCR_eBookDetalle*: a new field of a template (name, template, NULL), then its values: TXT a text or date field
-- (DOC_GRL01), SEC a key field (DOC_CVE02), LBL a number field (Doc_Num03). An existing field of that name in the
-- template is left as it is. The template's columns are written (MINETRA_CORE_CFG_DOCS_DIC_DATOS). Returns the field's id.
IF OBJECT_ID(N'spCR_eBookDetalleTXT') IS NOT NULL DROP PROCEDURE spCR_eBookDetalleTXT;
EXEC(N'CREATE PROCEDURE spCR_eBookDetalleTXT
    @Nombre nvarchar(255), @Plantilla int, @Id int, @Cve_Doc int, @Descripcion nvarchar(255), @Tabla nvarchar(128),
    @Configuracion nvarchar(255), @Obligatorio nvarchar(10), @PosX int, @PosY int, @Longitud int, @TabIndex int, @Ancho int,
    @NombreColumna nvarchar(255), @CampoPadre nvarchar(255), @CampoFiltro nvarchar(255), @Plantilla2 int,
    @NombreCampoBNG nvarchar(255), @EsCampoLlaveBNG nvarchar(10), @TablaBNG int, @Oculto nvarchar(10),
    @ActualizaChecka nvarchar(10), @Duplicado nvarchar(10), @Multiple nvarchar(10), @SoloLectura nvarchar(10),
    @EsCampoBase nvarchar(10), @Relacional nvarchar(10), @Nombre2 nvarchar(255), @Documentacion nvarchar(max),
    @ValidacionEspecial nvarchar(max), @FuncionEspecial nvarchar(max), @FuncionAutomatica nvarchar(10), @DefValue nvarchar(500),
    @HourType bit, @PageIndex int, @Multilinea bit, @FieldIsEmail smallint, @EnvironmentVariable int,
    @DisplayFormat nvarchar(100), @FunctionIn nvarchar(max), @FunctionOut nvarchar(max)
AS
BEGIN
    SET NOCOUNT ON;
    IF NOT EXISTS (SELECT 1 FROM DOC_GRL01 WHERE Cve_Doc = @Plantilla AND Nombre = @Nombre)
        INSERT INTO DOC_GRL01 (Cve_Doc, Dato_Gen, O_Dato, Coord_X, Coord_Y, Longitud, Idx_Tab, Width, Nom_Col, Cmp_Padre,
            Cmp_Filtro, Plantilla, Cmp_Binding, Llave, Tab_Bng, Oculto, ActualizaChecka, Unico, Multiple, SoloLectura, CmpBase,
            Rel_Def, Nombre, Documentacion, ValidacionEsp, FuncionEsp, FuncionAutomatica, DefValue, HourType, Page_Index,
            Multilinea, Field_is_Email, EnvironmentVariable, DisplayFormat, FunctionInParameters, FunctionOutParameters, Tipo_Sec)
        VALUES (@Cve_Doc, @Descripcion, @Obligatorio, @PosX, @PosY, @Longitud, @TabIndex, @Ancho, @NombreColumna, @CampoPadre,
            @CampoFiltro, @Plantilla2, @NombreCampoBNG, @EsCampoLlaveBNG, @TablaBNG, @Oculto, @ActualizaChecka, @Duplicado,
            @Multiple, @SoloLectura, @EsCampoBase, @Relacional, @Nombre, @Documentacion, @ValidacionEspecial, @FuncionEspecial,
            @FuncionAutomatica, @DefValue, @HourType, @PageIndex, @Multilinea, @FieldIsEmail, @EnvironmentVariable,
            @DisplayFormat, @FunctionIn, @FunctionOut, @Configuracion);
    EXEC MINETRA_CORE_CFG_DOCS_DIC_DATOS @Plantilla;
    SELECT MIN(Id_Dato01) FROM DOC_GRL01 WHERE Cve_Doc = @Plantilla AND Nombre = @Nombre;
END');

IF OBJECT_ID(N'spCR_eBookDetalleSEC') IS NOT NULL DROP PROCEDURE spCR_eBookDetalleSEC;
EXEC(N'CREATE PROCEDURE spCR_eBookDetalleSEC
    @Nombre nvarchar(255), @Plantilla int, @Id int, @Cve_Doc int, @Descripcion nvarchar(255), @Configuracion nvarchar(255),
    @Obligatorio nvarchar(10), @PosX int, @PosY int, @Uno nvarchar(10), @TabIndex int, @Nulo int, @NombreColumna nvarchar(255),
    @CampoPadre nvarchar(255), @CampoFiltro nvarchar(255), @Plantilla2 int, @NombreCampoBNG nvarchar(255),
    @EsCampoLlaveBNG nvarchar(10), @TablaBNG int, @Password nvarchar(10), @Oculto nvarchar(10), @ActualizaChecka nvarchar(10),
    @TablaPassword int, @WebService nvarchar(500), @Duplicado nvarchar(10), @SoloLectura nvarchar(10), @EsCampoBase nvarchar(50),
    @Relacional nvarchar(10), @Nombre2 nvarchar(255), @Documentacion nvarchar(max), @ValidacionEspecial nvarchar(max),
    @FuncionEspecial nvarchar(max), @FuncionAutomatica nvarchar(10), @DefValue nvarchar(500), @PageIndex int,
    @EnvironmentVariable int, @DisplayFormat nvarchar(100), @FunctionIn nvarchar(max), @FunctionOut nvarchar(max)
AS
BEGIN
    SET NOCOUNT ON;
    IF NOT EXISTS (SELECT 1 FROM DOC_CVE02 WHERE TemplateID = @Plantilla AND ReportLabel = @Nombre)
        INSERT INTO DOC_CVE02 (TemplateID, Description, HelpId, IsMandatory, Coord_X, Coord_Y, SectionType, TabIndex, FieldName,
            ParentField, FilterField, BASE01_id, BindingField, IsKeyField, BindingTable, IsPassword, Hide, ActualizaChecka,
            PasswordTable, WebService, [Unique], [ReadOnly], BaseField, Definitive, ReportLabel, Documentation, SpecialValidation,
            SpecialFunction, AutomaticSpecialFunction, DefaultValue, PageIndex, EnvironmentVariable, DisplayFormat,
            FunctionInParameters, FunctionOutParameters)
        VALUES (@Cve_Doc, @Descripcion, 0, @Obligatorio, @PosX, @PosY, @Configuracion, @TabIndex, @NombreColumna, @CampoPadre,
            @CampoFiltro, @Plantilla2, @NombreCampoBNG, @EsCampoLlaveBNG, @TablaBNG, @Password, @Oculto, @ActualizaChecka,
            @TablaPassword, @WebService, @Duplicado, @SoloLectura, @EsCampoBase, @Relacional, @Nombre, @Documentacion,
            @ValidacionEspecial, @FuncionEspecial, @FuncionAutomatica, @DefValue, @PageIndex, @EnvironmentVariable,
            @DisplayFormat, @FunctionIn, @FunctionOut);
    EXEC MINETRA_CORE_CFG_DOCS_DIC_DATOS @Plantilla;
    SELECT MIN(Id) FROM DOC_CVE02 WHERE TemplateID = @Plantilla AND ReportLabel = @Nombre;
END');

IF OBJECT_ID(N'spCR_eBookDetalleLBL') IS NOT NULL DROP PROCEDURE spCR_eBookDetalleLBL;
EXEC(N'CREATE PROCEDURE spCR_eBookDetalleLBL
    @Nombre nvarchar(255), @Plantilla int, @Id int, @Cve_Doc int, @Descripcion nvarchar(255), @Obligatorio nvarchar(10),
    @Configuracion nvarchar(255), @PosX int, @PosY int, @TabIndex int, @Ancho int, @NombreColumna nvarchar(255),
    @Validacion nvarchar(255), @CampoPadre nvarchar(255), @CampoFiltro nvarchar(255), @Plantilla2 int,
    @NombreCampoBNG nvarchar(255), @EsCampoLlaveBNG nvarchar(10), @TablaBNG int, @Oculto nvarchar(10),
    @ActualizaChecka nvarchar(10), @Formula nvarchar(max), @Letra nvarchar(10), @OrdenCalculo int, @Duplicado nvarchar(10),
    @SoloLectura nvarchar(10), @EsCampoBase nvarchar(10), @Relacional nvarchar(10), @Nombre2 nvarchar(255),
    @Documentacion nvarchar(max), @ValidacionEspecial nvarchar(max), @FuncionEspecial nvarchar(max),
    @FuncionAutomatica nvarchar(10), @LinkToBook int, @LinkaVista int, @DefValue nvarchar(500), @PageIndex int,
    @EnvironmentVariable int, @DisplayFormat nvarchar(100), @FunctionIn nvarchar(max), @FunctionOut nvarchar(max)
AS
BEGIN
    SET NOCOUNT ON;
    IF NOT EXISTS (SELECT 1 FROM Doc_Num03 WHERE Cve_Doc = @Plantilla AND Nombre = @Nombre)
        INSERT INTO Doc_Num03 (Cve_Doc, Dato_Num, O_Num, Tipo_Sec, Coord_X, Coord_Y, Idx_Tab, Width, Nom_Col, Valida, Cmp_Padre,
            Cmp_Filtro, Plantilla, Cmp_Binding, Llave, Tab_Bng, Oculto, Actualiza, Formula, Letra, OrdenCalculo, Nom_SoloL,
            CmpBase, Rel_Def, Nombre, Documentacion, ValidacionEsp, FuncionEsp, FuncionAutomatica, LinkBook, LinkVista, DefValue,
            Page_Index, EnvironmentVariable, DisplayFormat, FunctionInParameters, FunctionOutParameters)
        VALUES (@Cve_Doc, @Descripcion, @Obligatorio, @Configuracion, @PosX, @PosY, @TabIndex, @Ancho, @NombreColumna,
            @Validacion, @CampoPadre, @CampoFiltro, @Plantilla2, @NombreCampoBNG, @EsCampoLlaveBNG, @TablaBNG, @Oculto,
            @ActualizaChecka, @Formula, @Letra, @OrdenCalculo, @SoloLectura, @EsCampoBase, @Relacional, @Nombre, @Documentacion,
            @ValidacionEspecial, @FuncionEspecial, @FuncionAutomatica, @LinkToBook, @LinkaVista, @DefValue, @PageIndex,
            @EnvironmentVariable, @DisplayFormat, @FunctionIn, @FunctionOut);
    EXEC MINETRA_CORE_CFG_DOCS_DIC_DATOS @Plantilla;
    SELECT MIN(Id_Num) FROM Doc_Num03 WHERE Cve_Doc = @Plantilla AND Nombre = @Nombre;
END');

-- spAX_eBookDetalle*: an existing field changed, by its id: TXT and SEC its place and layout with its values, Campo,
-- EMP and LBLEMP its data of a text, key or number field, LBL a number field's place and layout.
IF OBJECT_ID(N'spAX_eBookDetalleTXT') IS NOT NULL DROP PROCEDURE spAX_eBookDetalleTXT;
EXEC(N'CREATE PROCEDURE spAX_eBookDetalleTXT
    @Descripcion nvarchar(255), @PosX int, @PosY int, @Longitud int, @Obligatorio nvarchar(10), @Configuracion nvarchar(255),
    @TabIndex int, @Ancho int, @CampoPadre nvarchar(255), @CampoFiltro nvarchar(255), @NombreCampoBNG nvarchar(255),
    @EsCampoLlaveBNG nvarchar(10), @TablaBNG int, @Oculto nvarchar(10), @ActualizaChecka nvarchar(10), @SoloLectura nvarchar(10),
    @Duplicado nvarchar(10), @Multiple nvarchar(10), @EsCampoBase nvarchar(10), @Relacional nvarchar(10),
    @Documentacion nvarchar(max), @ValidacionEspecial nvarchar(max), @FuncionEspecial nvarchar(max),
    @FuncionAutomatica nvarchar(10), @DefValue nvarchar(500), @HourType bit, @PageIndex int, @Multilinea bit,
    @FieldIsEmail smallint, @EnvironmentVariable int, @DisplayFormat nvarchar(100), @FunctionInParameters nvarchar(max),
    @FunctionOutParameters nvarchar(max), @ID_Datos int, @Opcion int = 0
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE DOC_GRL01 SET Dato_Gen = @Descripcion, Coord_X = @PosX, Coord_Y = @PosY, Longitud = @Longitud, O_Dato = @Obligatorio,
        Tipo_Sec = @Configuracion, Idx_Tab = @TabIndex, Width = @Ancho, Cmp_Padre = @CampoPadre, Cmp_Filtro = @CampoFiltro,
        Cmp_Binding = @NombreCampoBNG, Llave = @EsCampoLlaveBNG, Tab_Bng = @TablaBNG, Oculto = @Oculto,
        ActualizaChecka = @ActualizaChecka, SoloLectura = @SoloLectura, Unico = @Duplicado, Multiple = @Multiple,
        CmpBase = @EsCampoBase, Rel_Def = @Relacional, Documentacion = @Documentacion, ValidacionEsp = @ValidacionEspecial,
        FuncionEsp = @FuncionEspecial, FuncionAutomatica = @FuncionAutomatica, DefValue = @DefValue, HourType = @HourType,
        Page_Index = @PageIndex, Multilinea = @Multilinea, Field_is_Email = @FieldIsEmail,
        EnvironmentVariable = @EnvironmentVariable, DisplayFormat = @DisplayFormat,
        FunctionInParameters = @FunctionInParameters, FunctionOutParameters = @FunctionOutParameters
     WHERE Id_Dato01 = @ID_Datos;
END');

IF OBJECT_ID(N'spAX_eBookDetalleCampo') IS NOT NULL DROP PROCEDURE spAX_eBookDetalleCampo;
EXEC(N'CREATE PROCEDURE spAX_eBookDetalleCampo
    @Descripcion nvarchar(255), @Long int, @Cnfg nvarchar(255), @CampoPadre nvarchar(255), @CampoFiltro nvarchar(255),
    @NombreCampoBNG nvarchar(255), @EsCampoLlaveBNG nvarchar(10), @TablaBNG int, @Dup nvarchar(10), @Multiple nvarchar(10),
    @Relacional nvarchar(10), @Documentacion nvarchar(max), @ValidacionEspecial nvarchar(max), @FuncionEspecial nvarchar(max),
    @FuncionAutomatica nvarchar(10), @HourType bit, @Multilinea bit, @FieldIsEmail smallint, @FunctionIn nvarchar(max),
    @FunctionOut nvarchar(max), @NombreCampo nvarchar(255), @eBook int, @Tipo int = 0
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE DOC_GRL01 SET Dato_Gen = @Descripcion, Longitud = @Long, Tipo_Sec = @Cnfg, Cmp_Padre = @CampoPadre,
        Cmp_Filtro = @CampoFiltro, Cmp_Binding = @NombreCampoBNG, Llave = @EsCampoLlaveBNG, Tab_Bng = @TablaBNG, Unico = @Dup,
        Multiple = @Multiple, Rel_Def = @Relacional, Documentacion = @Documentacion, ValidacionEsp = @ValidacionEspecial,
        FuncionEsp = @FuncionEspecial, FuncionAutomatica = @FuncionAutomatica, HourType = @HourType, Multilinea = @Multilinea,
        Field_is_Email = @FieldIsEmail, FunctionInParameters = @FunctionIn, FunctionOutParameters = @FunctionOut,
        Nombre = @NombreCampo
     WHERE Id_Dato01 = @eBook;
END');

IF OBJECT_ID(N'spAX_eBookDetalleSEC') IS NOT NULL DROP PROCEDURE spAX_eBookDetalleSEC;
EXEC(N'CREATE PROCEDURE spAX_eBookDetalleSEC
    @Descripcion nvarchar(255), @PosX int, @PosY int, @Oblig nvarchar(10), @Conf nvarchar(255), @TabIndex int,
    @CampoPadre nvarchar(255), @CampoFiltro nvarchar(255), @NombreCampoBNG nvarchar(255), @EsCampoLlaveBNG nvarchar(10),
    @TablaBNG int, @Oculto nvarchar(10), @ActualizaChecka nvarchar(10), @SoloLectura nvarchar(10), @Password nvarchar(10),
    @TablaPassword int, @WebService nvarchar(500), @Duplicado nvarchar(10), @EsCampoBase nvarchar(50), @Relacional nvarchar(10),
    @Documentacion nvarchar(max), @DefaultValue nvarchar(500), @ValidacionEspecial nvarchar(max), @FuncionEspecial nvarchar(max),
    @FuncionAutomatica nvarchar(10), @Page int, @EnvironmentVariable int, @DisplayFormat nvarchar(100),
    @FunctionInParameters nvarchar(max), @FunctionOutParameters nvarchar(max), @eBook_ID int, @Opcion int = 0
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE DOC_CVE02 SET Description = @Descripcion, Coord_X = @PosX, Coord_Y = @PosY, IsMandatory = @Oblig,
        SectionType = @Conf, TabIndex = @TabIndex, ParentField = @CampoPadre, FilterField = @CampoFiltro,
        BindingField = @NombreCampoBNG, IsKeyField = @EsCampoLlaveBNG, BindingTable = @TablaBNG, Hide = @Oculto,
        ActualizaChecka = @ActualizaChecka, [ReadOnly] = @SoloLectura, IsPassword = @Password, PasswordTable = @TablaPassword,
        WebService = @WebService, [Unique] = @Duplicado, BaseField = @EsCampoBase, Definitive = @Relacional,
        Documentation = @Documentacion, DefaultValue = @DefaultValue, SpecialValidation = @ValidacionEspecial,
        SpecialFunction = @FuncionEspecial, AutomaticSpecialFunction = @FuncionAutomatica, PageIndex = @Page,
        EnvironmentVariable = @EnvironmentVariable, DisplayFormat = @DisplayFormat,
        FunctionInParameters = @FunctionInParameters, FunctionOutParameters = @FunctionOutParameters
     WHERE Id = @eBook_ID;
END');

IF OBJECT_ID(N'spAX_eBookDetalleEMP') IS NOT NULL DROP PROCEDURE spAX_eBookDetalleEMP;
EXEC(N'CREATE PROCEDURE spAX_eBookDetalleEMP
    @Descripcion nvarchar(255), @Conf nvarchar(255), @CampoPadre nvarchar(255), @CampoFiltro nvarchar(255),
    @NombreCampoBNG nvarchar(255), @EsCampoLlaveBNG nvarchar(10), @TablaBNG int, @Pass nvarchar(10), @TablaPassword int,
    @WebService nvarchar(500), @Duplicado nvarchar(10), @Relacional nvarchar(10), @Documentacion nvarchar(max),
    @ValidacionEspecial nvarchar(max), @FuncionEspecial nvarchar(max), @FuncionAutomatica nvarchar(10),
    @FunctionInParameters nvarchar(max), @FunctionOutParameters nvarchar(max), @Nombre nvarchar(255), @ID int
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE DOC_CVE02 SET Description = @Descripcion, SectionType = @Conf, ParentField = @CampoPadre, FilterField = @CampoFiltro,
        BindingField = @NombreCampoBNG, IsKeyField = @EsCampoLlaveBNG, BindingTable = @TablaBNG, IsPassword = @Pass,
        PasswordTable = @TablaPassword, WebService = @WebService, [Unique] = @Duplicado, Definitive = @Relacional,
        Documentation = @Documentacion, SpecialValidation = @ValidacionEspecial, SpecialFunction = @FuncionEspecial,
        AutomaticSpecialFunction = @FuncionAutomatica, FunctionInParameters = @FunctionInParameters,
        FunctionOutParameters = @FunctionOutParameters, ReportLabel = @Nombre
     WHERE Id = @ID;
END');

IF OBJECT_ID(N'spAX_eBookDetalleLBL') IS NOT NULL DROP PROCEDURE spAX_eBookDetalleLBL;
EXEC(N'CREATE PROCEDURE spAX_eBookDetalleLBL
    @Descripcion nvarchar(255), @PosX int, @PosY int, @Requerido nvarchar(10), @Config nvarchar(255), @TabIndex int,
    @Validacion nvarchar(255), @Padre nvarchar(255), @CampoFiltro nvarchar(255), @NombreCampoBNG nvarchar(255),
    @EsCampoLlaveBNG nvarchar(10), @TablaBNG int, @Oculto nvarchar(10), @ActualizaChecka nvarchar(10), @DupVal nvarchar(10),
    @ReadOnly nvarchar(10), @Formula nvarchar(max), @OrdenCalculo int, @CampoBase nvarchar(10), @Relacional nvarchar(10),
    @Documentacion nvarchar(max), @ValidacionEspecial nvarchar(max), @FuncionEspecial nvarchar(max),
    @FuncionAutomatica nvarchar(10), @LinkToBook int, @LinkaVista int, @Default nvarchar(500), @Page int,
    @EnvironmentVariable int, @DisplayFormat nvarchar(100), @FunctionInParameters nvarchar(max),
    @FunctionOutParameters nvarchar(max), @Width int, @IdDatos int, @Opcion int = 0
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE Doc_Num03 SET Dato_Num = @Descripcion, Coord_X = @PosX, Coord_Y = @PosY, O_Num = @Requerido, Tipo_Sec = @Config,
        Idx_Tab = @TabIndex, Valida = @Validacion, Cmp_Padre = @Padre, Cmp_Filtro = @CampoFiltro, Cmp_Binding = @NombreCampoBNG,
        Llave = @EsCampoLlaveBNG, Tab_Bng = @TablaBNG, Oculto = @Oculto, Actualiza = @ActualizaChecka, Nom_SoloL = @ReadOnly,
        Formula = @Formula, OrdenCalculo = @OrdenCalculo, CmpBase = @CampoBase, Rel_Def = @Relacional,
        Documentacion = @Documentacion, ValidacionEsp = @ValidacionEspecial, FuncionEsp = @FuncionEspecial,
        FuncionAutomatica = @FuncionAutomatica, LinkBook = @LinkToBook, LinkVista = @LinkaVista, DefValue = @Default,
        Page_Index = @Page, EnvironmentVariable = @EnvironmentVariable, DisplayFormat = @DisplayFormat,
        FunctionInParameters = @FunctionInParameters, FunctionOutParameters = @FunctionOutParameters, Width = @Width
     WHERE Id_Num = @IdDatos;
END');

IF OBJECT_ID(N'spAX_eBookDetalleLBLEMP') IS NOT NULL DROP PROCEDURE spAX_eBookDetalleLBLEMP;
EXEC(N'CREATE PROCEDURE spAX_eBookDetalleLBLEMP
    @Descripcion nvarchar(255), @Config nvarchar(255), @Validacion nvarchar(255), @Padre nvarchar(255),
    @CampoFiltro nvarchar(255), @NombreCampoBNG nvarchar(255), @EsCampoLlaveBNG nvarchar(10), @TablaBNG int,
    @Calculo nvarchar(max), @OrdenCalculo int, @EsRelacional nvarchar(10), @Dup nvarchar(10), @Doc nvarchar(max),
    @ValidacionEspecial nvarchar(max), @FuncionEspecial nvarchar(max), @FuncionAutomatica nvarchar(10), @LinkToBook int,
    @LinkaVista int, @InParameters nvarchar(max), @FunctionOutParameters nvarchar(max), @Width int,
    @NombreCampo nvarchar(255), @eBookID int
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE Doc_Num03 SET Dato_Num = @Descripcion, Tipo_Sec = @Config, Valida = @Validacion, Cmp_Padre = @Padre,
        Cmp_Filtro = @CampoFiltro, Cmp_Binding = @NombreCampoBNG, Llave = @EsCampoLlaveBNG, Tab_Bng = @TablaBNG,
        Formula = @Calculo, OrdenCalculo = @OrdenCalculo, Rel_Def = @EsRelacional, CmpBase = @Dup, Documentacion = @Doc,
        ValidacionEsp = @ValidacionEspecial, FuncionEsp = @FuncionEspecial, FuncionAutomatica = @FuncionAutomatica,
        LinkBook = @LinkToBook, LinkVista = @LinkaVista, FunctionInParameters = @InParameters,
        FunctionOutParameters = @FunctionOutParameters, Width = @Width, Nombre = @NombreCampo
     WHERE Id_Num = @eBookID;
END');

-- ---------------------------------------------------------------- CFDI queries of the web API (apiTaldedorCore CLS_gComprobantesBAL)
-- Payroll CFDIs (TipoComprobanteSAT 'N') paid between @sd and @ed, 50 to a page; @getpages 1: the page count only.
-- Customer and supplier CFDIs by origin (@Mode = OrigenSAT), issuer, receiver and type, 50 to a page. Pages comes first;
-- ProjectInfo carries the company's LoProID.
IF OBJECT_ID(N'_api_getCfdisPaymentTest_2') IS NOT NULL DROP PROCEDURE _api_getCfdisPaymentTest_2;
EXEC(N'CREATE PROCEDURE _api_getCfdisPaymentTest_2
    @sd datetime,
    @ed datetime,
    @folioID nvarchar(20),
    @cancelada int,
    @serie nvarchar(25),
    @page int,
    @getpages int
AS
BEGIN
    SET NOCOUNT ON;
    DECLARE @PageSize int = 50;
    DECLARE @Total int;
    DECLARE @Project nvarchar(100) = ''{"LoProID":"'' + ISNULL(@folioID, '''') + ''"}'';
    SELECT @Total = COUNT(*) FROM bloqenc_gComprobantes
     WHERE ISNULL(ELIMINADO, 0) = 0 AND TipoComprobanteSAT = ''N''
       AND CONVERT(date, FechaPagoSAT) BETWEEN CONVERT(date, @sd) AND CONVERT(date, @ed)
       AND (CASE WHEN EstatusSAT = ''Cancelado'' THEN 1 ELSE 0 END) = @cancelada
       AND (ISNULL(@serie, '''') = '''' OR SerieSAT = @serie);
    IF @getpages = 1
    BEGIN
        SELECT CAST(@Total AS float) / @PageSize AS Pages;
        RETURN;
    END
    SELECT CAST(@Total AS float) / @PageSize AS Pages, UUIDSAT, SerieSAT, FolioSAT, FechaPagoSAT, FechaTimbradoSAT,
           RFCEmisorSAT, RazonSocialEmisorSAT, RFCReceptorSAT, RazonSocialReceptorSAT, PeriodicidadPagoSAT, SubtotalSAT,
           DescuentoSAT, TotalSAT, MonedaSAT, EstatusSAT, sComplemento, @Project AS ProjectInfo,
           CASE WHEN ISNULL(CfdiRelacionadoUUIDSAT, '''') = '''' THEN 1 ELSE 0 END AS flNoParent, FileXML
      FROM bloqenc_gComprobantes
     WHERE ISNULL(ELIMINADO, 0) = 0 AND TipoComprobanteSAT = ''N''
       AND CONVERT(date, FechaPagoSAT) BETWEEN CONVERT(date, @sd) AND CONVERT(date, @ed)
       AND (CASE WHEN EstatusSAT = ''Cancelado'' THEN 1 ELSE 0 END) = @cancelada
       AND (ISNULL(@serie, '''') = '''' OR SerieSAT = @serie)
     ORDER BY FechaPagoSAT, CVE_ENC
    OFFSET (@page - 1) * @PageSize ROWS FETCH NEXT @PageSize ROWS ONLY;
END');

IF OBJECT_ID(N'_api_getCfdisGeneral') IS NOT NULL DROP PROCEDURE _api_getCfdisGeneral;
EXEC(N'CREATE PROCEDURE _api_getCfdisGeneral
    @emisor nvarchar(13),
    @receptor nvarchar(13),
    @Mode nvarchar(10),
    @DocType nvarchar(10),
    @sd datetime,
    @ed datetime,
    @folioID nvarchar(20),
    @cancelada int,
    @serie nvarchar(25),
    @page int
AS
BEGIN
    SET NOCOUNT ON;
    DECLARE @PageSize int = 50;
    DECLARE @Total int;
    DECLARE @Project nvarchar(100) = ''{"LoProID":"'' + ISNULL(@folioID, '''') + ''"}'';
    SELECT @Total = COUNT(*) FROM bloqenc_gComprobantes
     WHERE ISNULL(ELIMINADO, 0) = 0 AND OrigenSAT = @Mode
       AND (ISNULL(@emisor, '''') = '''' OR RFCEmisorSAT = @emisor)
       AND (ISNULL(@receptor, '''') = '''' OR RFCReceptorSAT = @receptor)
       AND (ISNULL(@DocType, '''') = '''' OR TipoComprobanteSAT = @DocType)
       AND CONVERT(date, FechaFacturacionSAT) BETWEEN CONVERT(date, @sd) AND CONVERT(date, @ed)
       AND (CASE WHEN EstatusSAT = ''Cancelado'' THEN 1 ELSE 0 END) = @cancelada
       AND (ISNULL(@serie, '''') = '''' OR SerieSAT = @serie);
    SELECT CAST(@Total AS float) / @PageSize AS Pages, UUIDSAT, TipoComprobanteSAT, SerieSAT, FolioSAT, FechaFacturacionSAT,
           FechaTimbradoSAT, RFCEmisorSAT, RazonSocialEmisorSAT, RFCReceptorSAT, RazonSocialReceptorSAT, SubtotalSAT, DescuentoSAT,
           IvaSAT, TotalSAT, MonedaSAT, TipoCambioSAT, MetodoDePagoSAT, FormaDePagoSAT, EstatusSAT, sComplemento,
           @Project AS ProjectInfo, CASE WHEN ISNULL(CfdiRelacionadoUUIDSAT, '''') = '''' THEN 1 ELSE 0 END AS flNoParent, FileXML
      FROM bloqenc_gComprobantes
     WHERE ISNULL(ELIMINADO, 0) = 0 AND OrigenSAT = @Mode
       AND (ISNULL(@emisor, '''') = '''' OR RFCEmisorSAT = @emisor)
       AND (ISNULL(@receptor, '''') = '''' OR RFCReceptorSAT = @receptor)
       AND (ISNULL(@DocType, '''') = '''' OR TipoComprobanteSAT = @DocType)
       AND CONVERT(date, FechaFacturacionSAT) BETWEEN CONVERT(date, @sd) AND CONVERT(date, @ed)
       AND (CASE WHEN EstatusSAT = ''Cancelado'' THEN 1 ELSE 0 END) = @cancelada
       AND (ISNULL(@serie, '''') = '''' OR SerieSAT = @serie)
     ORDER BY FechaFacturacionSAT, CVE_ENC
    OFFSET (@page - 1) * @PageSize ROWS FETCH NEXT @PageSize ROWS ONLY;
END');
