' Business-layer operations for the chart of accounts and the catalogs tied to it, built on
' CLS_BaseDefaultBook. Two GetOrCreate methods find a default book by its code and return its tree
' configuration, creating and saving a default one when none is stored. Account saves and queries
' pass straight to DAL, while the SAT grouping-code methods run their own SQL through SqlHelper.
' EstructuraCatalago and EstructuraCatalagoByTipoCuenta load a CLS_BookDataset and fill each row's
' per-level code and description columns from its parent row, so a parent must come before its
' children in row order. SaveCatalogo then writes that dataset back.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer


Namespace eBook.BusinessLayer.DefaultBooks
    Partial Public Class CLS_CuentaContableBAL
        Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_BaseDefaultBook


#Region "Declaraciones"

        Private _oCuentaContableDal As LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks.CLS_CuentaContableDAL
        Private _dtCuentas As DataTable
#End Region

#Region "Metodos"
        ''' <summary>
        ''' Returns the tree configuration of the accounting chart-of-accounts book, or creates and
        ''' saves one on first use, so callers always get a configuration that has an Id.
        ''' </summary>
        Public Function GetOrCreateCuentaContableTreeConfig() As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructCfgInfo
            Dim oBook As New BusinessLayer.CLS_Book
            ' GetId returns a value of 0 or less when no book has this code, and that leads to the
            ' exception in the Else branch.
            Dim bookId As Integer = oBook.GetId(Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA)
            Dim TreeConfig As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructCfgInfo)
            If bookId > 0 Then
                Dim oTreeCfgBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_BookTreeStructCfg
                ' The lookup uses both BookId and Code, so a book can hold several tree
                ' configurations and only the one with this code is used here.
                TreeConfig = oTreeCfgBAL.FindBy(New EntityObjects.InternalBooks.CLS_BookTreeStructCfgInfo With {.BookId = bookId, .Code = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA_TREECONFIG_CODE})

                ' When several configurations match, the first in the returned list is used and
                ' the others are ignored.
                If TreeConfig IsNot Nothing AndAlso TreeConfig.Count > 0 Then
                    Return TreeConfig(0)
                Else
                    ' The default configuration allows adding, editing and deleting nodes but not
                    ' moving them within the tree. It declares four display fields in the order
                    ' name code, father code, headmaster and level.
                    Dim newTreeConfig As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructCfgInfo
                    With newTreeConfig
                        .BookId = bookId
                        .Code = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA_TREECONFIG_CODE
                        .Title = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA_TREECONFIG_TITTLE
                        .ParentFieldName = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA_TREECONFIG_PARENTFIELD
                        .AllowAddNew = True
                        .AllowEdit = True
                        .AllowDelete = True
                        .AllowMoveTree = False
                        ' The accounting catalog uses 10 for AccountCaracterNumber, while the
                        ' cash-flow catalog below uses 4.
                        .AccountCaracterNumber = 10
                        .IsAccountingCatalog = True
                        .FieldCfg = New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructFieldInfo)
                        .FieldCfg.Add(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructFieldInfo With {.FieldName = Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_NameCode, .FieldDescription = Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_NAME, .Order = 0})
                        .FieldCfg.Add(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructFieldInfo With {.FieldName = Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_CodeFather, .FieldDescription = Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_CodeFather, .Order = 1})
                        .FieldCfg.Add(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructFieldInfo With {.FieldName = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Headmaster, .FieldDescription = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Headmaster, .Order = 2})
                        .FieldCfg.Add(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructFieldInfo With {.FieldName = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Level, .FieldDescription = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Level, .Order = 3})
                    End With
                    ' The Id returned by Save is written back so that the returned object matches
                    ' the stored row, and later calls go through the FindBy branch.
                    newTreeConfig.Id = oTreeCfgBAL.Save(newTreeConfig)
                    Return newTreeConfig
                End If

            Else
                ' The book code is put into the message format, so the error names the missing
                ' book.
                Throw New Exception(String.Format(Constantes.ErrorLibreriaBase_NoFoundBook, Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA))
            End If

        End Function

        ''' <summary>
        ''' Works like GetOrCreateCuentaContableTreeConfig but for the cash-flow book. Its code,
        ''' title, AccountCaracterNumber (4) and IsAccountingCatalog (False) differ, while the field
        ''' layout is the same.
        ''' </summary>
        Public Function GetOrCreateCuentaFlujoTreeConfig() As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructCfgInfo
            Dim oBook As New BusinessLayer.CLS_Book
            Dim bookId As Integer = oBook.GetId(Constantes.MINETRA_EBOOK_DEFAULTBOOK_FLUJOEFECTIVO_COA)
            Dim TreeConfig As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructCfgInfo)
            If bookId > 0 Then
                Dim oTreeCfgBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_BookTreeStructCfg
                TreeConfig = oTreeCfgBAL.FindBy(New EntityObjects.InternalBooks.CLS_BookTreeStructCfgInfo With {.BookId = bookId, .Code = Constantes.MINETRA_EBOOK_DEFAULTBOOK_FLUJOEFECTIVO_COA_TREECONFIG_CODE})

                If TreeConfig IsNot Nothing AndAlso TreeConfig.Count > 0 Then
                    Return TreeConfig(0)
                Else
                    Dim newTreeConfig As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructCfgInfo
                    With newTreeConfig
                        .BookId = bookId
                        .Code = Constantes.MINETRA_EBOOK_DEFAULTBOOK_FLUJOEFECTIVO_COA_TREECONFIG_CODE
                        .Title = Constantes.MINETRA_EBOOK_DEFAULTBOOK_FLUJOEFECTIVO_COA_TREECONFIG_TITTLE
                        ' The parent field name comes from the accounting-book constant, so both
                        ' trees link nodes through the same column.
                        .ParentFieldName = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA_TREECONFIG_PARENTFIELD
                        .AllowAddNew = True
                        .AllowEdit = True
                        .AllowDelete = True
                        .AllowMoveTree = False
                        .AccountCaracterNumber = 4
                        .IsAccountingCatalog = False
                        .FieldCfg = New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructFieldInfo)
                        .FieldCfg.Add(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructFieldInfo With {.FieldName = Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_NameCode, .FieldDescription = Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_NAME, .Order = 0})
                        .FieldCfg.Add(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructFieldInfo With {.FieldName = Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_CodeFather, .FieldDescription = Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_CodeFather, .Order = 1})
                        .FieldCfg.Add(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructFieldInfo With {.FieldName = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Headmaster, .FieldDescription = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Headmaster, .Order = 2})
                        .FieldCfg.Add(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_BookTreeStructFieldInfo With {.FieldName = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Level, .FieldDescription = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Level, .Order = 3})
                    End With
                    ' Save assigns the Id, just as it does for the accounting configuration.
                    newTreeConfig.Id = oTreeCfgBAL.Save(newTreeConfig)
                    Return newTreeConfig
                End If

            Else
                Throw New Exception(String.Format(Constantes.ErrorLibreriaBase_NoFoundBook, Constantes.MINETRA_EBOOK_DEFAULTBOOK_FLUJOEFECTIVO_COA))
            End If

        End Function

        ''' <summary>
        ''' Guarda el Objeto de Cuenta Contable
        ''' </summary>
        Public Overloads Function Save(ByVal Cuenta As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo,
                                       ByVal CuentaMayorInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo) As Integer
            Dim oCuenta As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo
            Dim result As Integer = 0

            ' Every exception in this block is caught below, including the one raised for a null
            ' account. The caller therefore always gets the message wrapped in the save-error
            ' format.
            Try
                If Cuenta IsNot Nothing Then

                    oCuenta = Cuenta
                    ' FillNivelesCuenta runs with the parent account before the insert or update,
                    ' so whatever it sets on Cuenta is written in the same call.
                    FillNivelesCuenta(Cuenta, CuentaMayorInfo)
                    ' An Id of 0 marks a new account. Insert's return value becomes the result,
                    ' while for an update the existing Id is returned.
                    If oCuenta.Id = 0 Then
                        ''cuenta Nueva
                        result = DAL.Insert(Cuenta)

                    Else
                        DAL.Update(Cuenta)
                        result = oCuenta.Id
                    End If
                Else
                    ' Null input is reported as a missing item, but the Catch below rewraps it in
                    ' the save-error text.
                    Throw New Exception(Constantes.ErrorLibreriaBase_NoFoundItem)
                End If
            Catch ex As Exception
                ' The original message is placed inside the save-error format and written to the
                ' console. A new exception carrying only that text is thrown, so the original
                ' exception type is not passed on to the caller.
                Dim cadenaError As String = String.Format(Constantes.ErrorLibreriaGeneral_SaveBook, ex.Message)
                System.Console.WriteLine(cadenaError)
                Throw New Exception(cadenaError)
            End Try

            Return result
        End Function


        ''' <summary>
        ''' Obtiene el Objeto de Cuenta Contable
        ''' </summary>
        ''' <param name="CveCtaContable">Clave de la Cuenta Contable</param>
        Public Function GetCuentaInfo(ByVal CveCtaContable As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo
            ' Looks up the account by its code string through DAL and returns whatever DAL
            ' returns, with no checks added.
            Dim oCuentaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo
            oCuentaInfo = DAL.GetCuentaInfo(CveCtaContable)
            Return oCuentaInfo
        End Function

        ''' <summary>
        '''  Obtiene el Objeto de Cuenta Contable
        ''' </summary>
        ''' <param name="Id">ID de la Cuenta Contable</param>
        Public Function GetCuentaInfo(ByVal Id As Integer) As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo
            ' Overload that looks up the account by its numeric Id and passes the DAL result back
            ' unchanged.
            Dim oCuentaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo
            oCuentaInfo = DAL.GetCuentaInfo(Id)
            Return oCuentaInfo
        End Function

        ''' <summary>
        ''' Busca y retorna la clave de acuerdo al nivel enviado
        ''' </summary>
        ''' <param name="CveCtaContable">Clave del Nivel Actual</param>
        ''' <param name="Nivel">Nivel que se desea obtener</param>
        Public Function GetCuentaPadre(ByVal CveCtaContable As String, ByVal Nivel As Integer) As String
            ' Passes the current code and the wanted level to DAL and returns the code DAL finds
            ' for that level.
            Dim result As String
            result = DAL.GetCuentaPadre(CveCtaContable, Nivel)
            Return result
        End Function


        ''' <summary>
        ''' Returns DAL's help table as is.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Dim result As DataTable
            result = DAL.GetSimpleHelpTable
            Return result
        End Function

        ''' <summary>
        ''' Returns the DAL table of accounts for the given level number.
        ''' </summary>
        Public Function GetCuentasNivelX(ByVal Nivel As Integer) As DataTable
            Dim result As DataTable
            result = DAL.GetCuentasNivelX(Nivel)
            Return result
        End Function

        ''' <summary>
        ''' Returns the DAL table for the given book id, with no filtering added here.
        ''' </summary>
        Public Function GetCuentasNivel8(ByVal BookId As Integer) As DataTable
            Return DAL.GetCuentasNivel8(BookId)

        End Function

        ''' <summary>
        ''' Returns the DAL table of account-to-department links for the given relation book.
        ''' </summary>
        Public Function GetRelacionCuentaDepto(ByVal BookRelacionCuentaDepto As Integer) As DataTable
            Return DAL.GetRelacionCuentaDepto(BookRelacionCuentaDepto)
        End Function

        ''' <summary>
        ''' Passes the rows and the relation book id to DAL, and DAL's Boolean is the result.
        ''' </summary>
        Public Function SaveRelacionCuentaDepto(ByVal Rows() As DataRow, ByVal BookRelacionCuentaDepto As Integer) As Boolean
            Return DAL.SaveRelacionCuentaDepto(Rows, BookRelacionCuentaDepto)
        End Function

        ''' <summary>
        ''' Reads every row of the SAT grouping-code catalog header table, sorted first by the
        ''' ACUMULABLE column and then by grouping code, both ascending.
        ''' </summary>
        Public Function GetSimpleHelpTableCatalogoSAT() As DataTable
            Dim BookIdCodeDetail As String = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CATALOGOAGRUPADOR_DEL_SAT
            Try
                Dim TableName As String
                Dim Sql As String
                ' The physical table name is found from the catalog's book code at run time, so it
                ' is wrapped in brackets when placed in the SQL.
                TableName = eBOOK.DataLayer.Functions.GetHeaderTableName(BookIdCodeDetail)

                Sql = "SELECT * FROM [" & TableName
                Sql += "] order by [" & Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_ACUMULABLE & "] asc,[" & Constantes.MINETRA_EBOOK_DEFAULTBOOK_ACCOUNTSAT_FIELD_CodigoAgrupador & "] asc"
                ' Runs against the system connection string, not a book-specific connection.
                Return SqlHelper.ExecuteDatatable(Sql, CONFIG.SystemConnectionString)

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Returns True when at least one row of the SAT catalog header has the given grouping
        ''' code, and False otherwise, including when the query returns Nothing.
        ''' </summary>
        Public Function ExisteCodigoCatalogoSAT(ByVal CodigoAgrupadorSAT As String) As Boolean
            Dim BookIdCodeDetail As String = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CATALOGOAGRUPADOR_DEL_SAT

            Try
                Dim Sql As String
                Dim TableName As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookIdCodeDetail)

                Sql = "SELECT * FROM [" & TableName
                ' Single quotes in the code are doubled so that the value stays inside the SQL
                ' string literal. For example, O'1 becomes 'O''1'.
                Sql += "] where  " & Constantes.MINETRA_EBOOK_DEFAULTBOOK_ACCOUNTSAT_FIELD_CodigoAgrupador & " = '" & Replace(CodigoAgrupadorSAT, "'", "''") & "'"
                Dim catsat As DataTable = SqlHelper.ExecuteDatatable(Sql, CONFIG.SystemConnectionString)
                If catsat IsNot Nothing AndAlso catsat.Rows.Count > 0 Then
                    Return True

                End If

            Catch ex As Exception
                Throw ex
            End Try
            ' Reached when the query returns Nothing or no rows.
            Return False
        End Function

        ''' <summary>
        ''' Writes one of three embedded icon bitmaps to a temporary file under
        ''' ApplicationPath\PhotoTemporal and returns the full path. An unknown location returns an
        ''' empty string and no file is written.
        ''' </summary>
        Private Function DownloadPhoto(ByVal location As Object) As String
            Try
                Dim workingFolder As String = Path.Combine(ApplicationPath, "PhotoTemporal")
                ' The name is built from the location value and a timestamp precise to the second,
                ' with no file extension. Two calls for the same location in the same second get
                ' the same path, and the later write replaces the earlier file.
                Dim fileNamePhoto As String = String.Format("Photo_Cuenta_{0}_{1}", location, Format(Now, "yyyyMMddHHmmss"))
                Dim filePathToSaveTmp As String = Path.Combine(workingFolder, fileNamePhoto)

                ' The folder is created before any Save call, because Bitmap.Save needs the target
                ' directory to exist.
                If Not Directory.Exists(workingFolder) Then Directory.CreateDirectory(workingFolder)

                Dim bmap As System.Drawing.Bitmap = Nothing
                ' The location value is compared with the three icon field constants, and each one
                ' selects its image from the UIModule resources.
                Select Case location
                    Case MINETRA_EBOOK_DEFAULTBOOK_FIELD_IconCuentaContableClaveGenerica
                        bmap = Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.UIModule.Img_ClaveGenerica
                    Case MINETRA_EBOOK_DEFAULTBOOK_FIELD_IconCuentaContableClaveSAT
                        bmap = Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.UIModule.Img_ClaveSAT
                    Case MINETRA_EBOOK_DEFAULTBOOK_FIELD_IconCuentaContableComprobante
                        bmap = Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.UIModule.Img_Comprobante
                    ' Returns before Save is reached, so bmap is never used while still Nothing.
                    Case Else
                        Return String.Empty
                End Select

                bmap.Save(filePathToSaveTmp)

                Return filePathToSaveTmp
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Makes sure the account-level update procedure exists and is registered. It returns the
        ''' Id of the procedure record.
        ''' </summary>
        Public Function GetOrCreateActualizaNivelesProcess() As Integer
            ' DAL.CreateActualizaNivelesCuenta runs first, before the procedure record is read or
            ' saved.
            DAL.CreateActualizaNivelesCuenta()

            Dim strProcedureScript As String = Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.UIModule.MINETRA_ACTUALIZA_NIVELES
            Dim procedureName As String = MINETRA_EBOOK_DEFAULTBOOK_BOOK_ActualizaNivelCuentaContable
            Dim procedureDbBaL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL
            ' The procedure record is found by name. If it is missing, a new record is made and
            ' its fields are then filled the same way.
            Dim procedureDbInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo = procedureDbBaL.GetEntityObjects(procedureName)
            ' Code, description, name and script are overwritten on every call, so the stored
            ' script always matches the MINETRA_ACTUALIZA_NIVELES resource after this method runs.
            If procedureDbInfo Is Nothing Then procedureDbInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo
            With procedureDbInfo
                .Code = procedureName
                .Description = "Actualizacion de niveles de cuenta"
                .Name = procedureName
                .StoredProcedure = strProcedureScript
            End With

            ' The Id from Save is assigned before UpdateBaseStoredProcedure receives the object,
            ' so a newly created record reaches it with its stored Id.
            procedureDbInfo.Id = procedureDbBaL.Save(procedureDbInfo)
            procedureDbBaL.UpdateBaseStoredProcedure(procedureDbInfo)

            Return procedureDbInfo.Id

        End Function

        ''' <summary>
        ''' Loads the default chart-of-accounts table and fills, for each row, the level slots 1 to
        ''' 8 of account code and description. Every ancestor's values come first, and the row's own
        ''' value goes at its level. The dataset is returned without saving; SaveCatalogo writes it
        ''' back.
        ''' </summary>
        Public Function EstructuraCatalago() As CLS_BookDataset
            Try
                ' The dataset is keyed by the name-code field, which is also the column used below
                ' to find each row's parent.
                Dim CatalogoCuentasDataset As New CLS_BookDataset(Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA, Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA_TablaElementosDefault, Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_NameCode)

                Dim aCuenta As String = String.Empty
                Dim GCuenta As String = String.Empty
                Dim cuentaMayor As String = String.Empty
                Dim accountLevel As Integer = 0
                Dim fieldName As String = String.Empty
                Dim fieldDescription As String = String.Empty
                Dim newAcount As String
                Dim conta As String
                Dim SubCuenta As DataRow
                ' An empty or missing header table is an error, not an empty result.
                If CatalogoCuentasDataset.HeaderTable IsNot Nothing AndAlso CatalogoCuentasDataset.HeaderTable.Rows.Count > 0 Then
                    For Each rowSubCta As DataRow In CatalogoCuentasDataset.HeaderTable.Rows
                        SubCuenta = rowSubCta
                        '' Inicializa los campos default
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "1") = String.Empty
                        ' All sixteen slots are cleared before the row is rebuilt, so values from
                        ' an earlier run never remain. Only slots 1 to 8 are reset, so levels
                        ' outside that range name a column this method never clears.
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "2") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "3") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "4") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "5") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "6") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "7") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "8") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "1") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "2") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "3") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "4") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "5") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "6") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "7") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "8") = String.Empty

                        ''Procesamiento del Registro
                        aCuenta = SubCuenta(MINETRA_EBOOK_MAIN_BOOK_FIELD_NameCode).ToString.Trim
                        ' The description slots are filled from the CodeFather column and the code
                        ' slots from the name-code column.
                        GCuenta = SubCuenta(MINETRA_EBOOK_MAIN_BOOK_FIELD_CodeFather).ToString.Trim
                        cuentaMayor = SubCuenta(MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Headmaster).ToString.Trim
                        ' CInt throws on a non-numeric level. The Catch rethrows it, and the whole
                        ' build stops.
                        accountLevel = CInt(SubCuenta(MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Level).ToString.Trim)
                        ' A row at the LEVELMaxIndex level stores only its own code and
                        ' description in slot 1, with no parent lookup.
                        If accountLevel = CDbl(MINETRA_EBOOK_DEFAULTBOOK_FIELD_LEVELMaxIndex) Then
                            SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "1") = aCuenta
                            SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "1") = GCuenta
                        Else
                            ' The parent is found by the row's headmaster code, with quotes
                            ' doubled for DataTable.Select. The parent row's values are read as
                            ' they stand at this moment, so they are already rebuilt only if the
                            ' parent came earlier in HeaderTable.Rows.
                            Dim rowsSelect() As DataRow = CatalogoCuentasDataset.HeaderTable.Select("[" & MINETRA_EBOOK_MAIN_BOOK_FIELD_NameCode & "] = '" & Replace(cuentaMayor.ToString.Trim, "'", "''") & "'", "")

                            If rowsSelect IsNot Nothing AndAlso rowsSelect.Length > 0 Then
                                ' In VB, CODEFATHER and CodeFather name the same constant, so this
                                ' copies the parent's CodeFather value into the row's
                                ' CODEFATHERLEVEL column.
                                SubCuenta(MINETRA_EBOOK_MAIN_BOOK_FIELD_CODEFATHERLEVEL) = rowsSelect(0)(MINETRA_EBOOK_MAIN_BOOK_FIELD_CODEFATHER)
                                ' Copies the parent's slots 1 to the parent's level. For example,
                                ' a parent at level 2 with codes 1000 and 1100 gives a child at
                                ' level 3 those two codes in slots 1 and 2.
                                For i As Integer = 1 To CInt(rowsSelect(0)(MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Level))
                                    fieldName = MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & CStr(i)
                                    fieldDescription = MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & CStr(i)
                                    newAcount = String.Empty
                                    conta = String.Empty
                                    newAcount = rowsSelect(0)(fieldName).ToString.Trim
                                    conta = rowsSelect(0)(fieldDescription).ToString.Trim

                                    SubCuenta(fieldName) = newAcount
                                    SubCuenta(fieldDescription) = conta
                                Next
                            End If

                            '' Define el Nombre Completo de la cuenta
                            fieldName = MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & CStr(accountLevel)
                            ' The row's own code and description then go into the slot for its
                            ' level, so in the example slot 3 gets the child's code 1101. When no
                            ' parent is found, only this slot is filled and the lower slots stay
                            ' empty.
                            fieldDescription = MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & CStr(accountLevel)
                            SubCuenta(fieldName) = aCuenta
                            SubCuenta(fieldDescription) = GCuenta
                        End If
                    Next

                    ' Changes are made only on the in-memory DataRows. Nothing is saved until
                    ' SaveCatalogo calls Update.
                    Return CatalogoCuentasDataset
                Else
                    ' Thrown inside the Try and rethrown by the Catch, so callers see the no-rows
                    ' message.
                    Throw New Exception(Constantes.ErrorLibreriaBase_NoFoundRows)
                End If


            Catch ex As Exception
                ' Every failure during the build, such as a bad level value or a missing column,
                ' reaches the caller through this rethrow.
                Throw ex
            End Try


        End Function


        ''' <summary>
        ''' Same slot-filling process as EstructuraCatalago, but applied to the table of one account
        ''' type.
        ''' </summary>
        Public Function EstructuraCatalagoByTipoCuenta(ByVal _TipoCuenta As String) As CLS_BookDataset
            Try
                ' The table name is the per-account-type constant with _TipoCuenta appended
                ' directly, with no separator or check.
                Dim CatalogoCuentasDataset As New CLS_BookDataset(Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA, Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA_TablaElementosPorTipoDeCuenta & _TipoCuenta, Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_NameCode)

                Dim aCuenta As String = String.Empty
                Dim GCuenta As String = String.Empty
                Dim cuentaMayor As String = String.Empty
                Dim accountLevel As Integer = 0
                Dim fieldName As String = String.Empty
                Dim fieldDescription As String = String.Empty
                Dim newAcount As String
                Dim conta As String
                Dim SubCuenta As DataRow
                ' An account type with no rows raises the same no-rows exception as the default
                ' catalog.
                If CatalogoCuentasDataset.HeaderTable IsNot Nothing AndAlso CatalogoCuentasDataset.HeaderTable.Rows.Count > 0 Then
                    For Each rowSubCta As DataRow In CatalogoCuentasDataset.HeaderTable.Rows
                        SubCuenta = rowSubCta
                        '' Inicializa los campos default
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "1") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "2") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "3") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "4") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "5") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "6") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "7") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "8") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "1") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "2") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "3") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "4") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "5") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "6") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "7") = String.Empty
                        SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "8") = String.Empty

                        ''Procesamiento del Registro
                        aCuenta = SubCuenta(MINETRA_EBOOK_MAIN_BOOK_FIELD_NameCode).ToString.Trim
                        GCuenta = SubCuenta(MINETRA_EBOOK_MAIN_BOOK_FIELD_CodeFather).ToString.Trim
                        cuentaMayor = SubCuenta(MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Headmaster).ToString.Trim
                        accountLevel = CInt(SubCuenta(MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Level).ToString.Trim)
                        ' Top-level rows fill only slot 1, as in EstructuraCatalago.
                        If accountLevel = CDbl(MINETRA_EBOOK_DEFAULTBOOK_FIELD_LEVELMaxIndex) Then
                            SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & "1") = aCuenta
                            SubCuenta(MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & "1") = GCuenta
                        Else
                            ' The parent is looked up only within the same account-type table, so
                            ' a parent stored under another type is not found, and the row then
                            ' gets only its own level slot.
                            Dim rowsSelect() As DataRow = CatalogoCuentasDataset.HeaderTable.Select("[" & MINETRA_EBOOK_MAIN_BOOK_FIELD_NameCode & "] = '" & Replace(cuentaMayor.ToString.Trim, "'", "''") & "'", "")

                            If rowsSelect IsNot Nothing AndAlso rowsSelect.Length > 0 Then
                                SubCuenta(MINETRA_EBOOK_MAIN_BOOK_FIELD_CODEFATHERLEVEL) = rowsSelect(0)(MINETRA_EBOOK_MAIN_BOOK_FIELD_CODEFATHER)
                                ' The parent's Level value sets how many slots are copied. A
                                ' parent with an empty or non-numeric level makes CInt throw here.
                                For i As Integer = 1 To CInt(rowsSelect(0)(MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Level))
                                    fieldName = MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & CStr(i)
                                    fieldDescription = MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & CStr(i)
                                    newAcount = String.Empty
                                    conta = String.Empty
                                    newAcount = rowsSelect(0)(fieldName).ToString.Trim
                                    conta = rowsSelect(0)(fieldDescription).ToString.Trim

                                    SubCuenta(fieldName) = newAcount
                                    SubCuenta(fieldDescription) = conta
                                Next
                            End If

                            '' Define el Nombre Completo de la cuenta
                            fieldName = MINETRA_EBOOK_MAIN_FIELD_ACCOUNT & CStr(accountLevel)
                            fieldDescription = MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION & CStr(accountLevel)
                            SubCuenta(fieldName) = aCuenta
                            SubCuenta(fieldDescription) = GCuenta
                        End If
                    Next

                    ' The filled dataset is returned unsaved, for the caller to pass to
                    ' SaveCatalogo.
                    Return CatalogoCuentasDataset
                Else
                    ' Same no-rows error as in EstructuraCatalago.
                    Throw New Exception(Constantes.ErrorLibreriaBase_NoFoundRows)
                End If


            Catch ex As Exception
                Throw ex
            End Try


        End Function

        ''' <summary>
        ''' Writes back all changes in a dataset built by one of the EstructuraCatalago methods. It
        ''' returns True whenever Update does not throw, and any failure is rethrown to the caller.
        ''' </summary>
        Public Function SaveCatalogo(CatalogoCuentasDataset As CLS_BookDataset) As Boolean
            Try
                ' Update saves every row changed by the slot-filling loop, including the cleared
                ' and copied level columns.
                CatalogoCuentasDataset.Update()
                Return True
            Catch ex As Exception
                Throw ex
            End Try

        End Function
#End Region

    End Class
End Namespace
