' Keeps the chart-of-accounts book consistent. The help getters find or create the lookup "help"
' records that list accounts of the "Cuenta" and "CuentaFlujo" books. CreateCtaContable appends a
' new account row to the class's book dataset. VerifyCuentasContables runs a fixed series of
' spActCtasBan calls, adjusts the bank's complementary cheque accounts, writes up to four
' looked-up account codes into the first header row, and then saves. Each help getter searches by
' description first and saves a new help only when none matches, so repeated calls return the same
' Id.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.EVRERA.Data.GeneralTables
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.BusinessLayer.DefaultBooks
Partial Public Class CLS_CuentaContableBAL
    Inherits CLS_BaseDefaultBook

#Region "Propiedades y Atributos de la Clase"

    Private oDAL As CLS_CuentaContableDAL

    ''' <summary>
    ''' Book dataset whose HeaderTable receives the rows built by CreateCtaContable, so it must be
    ''' assigned before that method runs. VerifyCuentasContables declares and updates its own local
    ''' dataset instead of this field.
    ''' </summary>
    Private oDataset As CLS_BookDataset
    Private oProgressTable As ProgressTableDataTable
    Private oDataTable As DataTable
#End Region

#Region "Metodos Generales"
    ''' <summary>
    ''' Looks up the "Cuenta" book and returns the Id of the help described as "Cuentas Book". When
    ''' that help is missing, it creates one that uses the four account columns as both fields and
    ''' headers and the book's header table as its table. When the book is missing or its Id is not
    ''' positive, no help is searched and the function returns 0, the default Integer.
    ''' </summary>
    Public Shared Function GetHelp_Cuenta() As Integer
        Try
            Dim oBusinessBook As New CLS_Book
            Dim oBook As CLS_BookInfo = oBusinessBook.GetBook("Cuenta")
            Dim Cuenta As Boolean
            If oBook IsNot Nothing Then
                Cuenta = oBook.Id > 0
            End If

            If Cuenta Then
                Dim HelpBusiness As New CLS_HELP

                Dim oCriteria As New CLS_TabEstInfo
                oCriteria.Description = "Cuentas Book"
                Dim helps As List(Of CLS_TabEstInfo) = HelpBusiness.FindBy(oCriteria)

                Dim HelpId As Integer
                ' Only the first match is used when several helps share the description.
                If helps IsNot Nothing AndAlso helps.Count > 0 Then
                    HelpId = helps(0).Id
                Else

                    'Creamos el nuevo help
                    oCriteria.Field1 = "Cve_Cta_Contable"
                    oCriteria.Field2 = "Nombre_del_Concepto"
                    oCriteria.Field3 = "Tipo_Cuenta"
                    oCriteria.Field4 = "Nivel"

                    oCriteria.Header1 = "Cve_Cta_Contable"
                    oCriteria.Header2 = "Nombre_del_Concepto"
                    oCriteria.Header3 = "Tipo_Cuenta"
                    oCriteria.Header4 = "Nivel"

                    oCriteria.TableName = oBook.HeaderTableName
                    ' The code is the table name followed by the book Id, so table "T" with book
                    ' 12 gives "T12".
                    oCriteria.Code = oCriteria.TableName & oBook.Id.ToString
                    oCriteria.Status = CLS_TabEstInfo.eStatus.Active

                    ' The value returned by Save is taken as the new help's Id.
                    HelpId = HelpBusiness.Save(oCriteria)
                End If
                Return HelpId
            End If

        Catch exc As Exception
            Throw exc
        End Try
    End Function

    ''' <summary>
    ''' Does the same lookup-or-create as the parameterless version, but resolves the book by name
    ''' through GetBookId and then GetBook. The name is appended to the description, so a book named
    ''' X gets "Cuentas Book X" and each book keeps its own help. Returns 0 when the book is not
    ''' found or its Id is not positive.
    ''' </summary>
    Public Shared Function GetHelp_Cuenta(BookNames As String) As Integer
        Try
            Dim oBusinessBook As New CLS_Book
            Dim cuentaBookId = oBusinessBook.GetBookId(BookNames)
            Dim oBook As CLS_BookInfo = oBusinessBook.GetBook(cuentaBookId)
            Dim Cuenta As Boolean
            If oBook IsNot Nothing Then
                Cuenta = oBook.Id > 0
            End If

            If Cuenta Then
                Dim HelpBusiness As New CLS_HELP

                Dim oCriteria As New CLS_TabEstInfo
                oCriteria.Description = If("Cuentas Book " & BookNames, String.Empty)
                Dim helps As List(Of CLS_TabEstInfo) = HelpBusiness.FindBy(oCriteria)

                Dim HelpId As Integer
                If helps IsNot Nothing AndAlso helps.Count > 0 Then
                    HelpId = helps(0).Id
                Else

                    'Creamos el nuevo help
                    oCriteria.Field1 = "Cve_Cta_Contable"
                    oCriteria.Field2 = "Nombre_del_Concepto"
                    oCriteria.Field3 = "Tipo_Cuenta"
                    oCriteria.Field4 = "Nivel"

                    oCriteria.Header1 = "Cve_Cta_Contable"
                    oCriteria.Header2 = "Nombre_del_Concepto"
                    oCriteria.Header3 = "Tipo_Cuenta"
                    oCriteria.Header4 = "Nivel"

                    oCriteria.TableName = oBook.HeaderTableName
                    oCriteria.Code = oCriteria.TableName & oBook.Id.ToString
                    oCriteria.Status = CLS_TabEstInfo.eStatus.Active

                    HelpId = HelpBusiness.Save(oCriteria)
                End If
                Return HelpId
            End If

        Catch exc As Exception
            Throw exc
        End Try
    End Function

#Region "Modificaciones Reporte de Flujo"
    ''' <summary>
    ''' Resolves the "Cuenta" book and delegates to the other overload, so the level-8 filter is
    ''' built from that book's name.
    ''' </summary>
    Public Function GetHelp_CuentaFlujoNivel8() As Integer

        Dim oBusinessBook As New CLS_Book
        Dim oBook As CLS_BookInfo = oBusinessBook.GetBook("Cuenta")
        Return GetHelp_CuentaFlujoNivel8(oBook)

    End Function

    ''' <summary>
    ''' Returns the help over the "CuentaFlujo" book filtered through GetFilter_CuentaNivel8 for the
    ''' given account book. It proceeds only when both books are present and the CuentaFlujo Id is
    ''' positive, and otherwise returns 0.
    ''' </summary>
    Public Function GetHelp_CuentaFlujoNivel8(CuentaBookInfo As CLS_BookInfo) As Integer
        Try
            Dim oBusinessBook As New CLS_Book
            Dim oBook As CLS_BookInfo = oBusinessBook.GetBook("CuentaFlujo")
            Dim Cuenta As Boolean
            ' A Nothing CuentaBookInfo leaves Cuenta False, which keeps the later
            ' CuentaBookInfo.Name access from failing.
            If oBook IsNot Nothing AndAlso CuentaBookInfo IsNot Nothing Then
                Cuenta = oBook.Id > 0
            End If

            If Cuenta Then
                Dim HelpBusiness As New CLS_HELP

                Dim oCriteria As New CLS_TabEstInfo
                ' The description differs from the one in GetHelp_CuentaFlujo, so the filtered
                ' level-8 help is kept apart from the plain one.
                oCriteria.Description = "Cuentas Flujo Efectivo Nivel 8"
                Dim helps As List(Of CLS_TabEstInfo) = HelpBusiness.FindBy(oCriteria)

                Dim HelpId As Integer
                If helps IsNot Nothing AndAlso helps.Count > 0 Then
                    HelpId = helps(0).Id
                Else

                    'Creamos el nuevo help
                    oCriteria.Field1 = "Cve_Cta_Contable"
                    oCriteria.Field2 = "Nombre_del_Concepto"
                    oCriteria.Field3 = "Tipo_Cuenta"
                    oCriteria.Field4 = "Nivel"

                    oCriteria.Header1 = "Cve_Cta_Contable"
                    oCriteria.Header2 = "Nombre_del_Concepto"
                    oCriteria.Header3 = "Tipo_Cuenta"
                    oCriteria.Header4 = "Nivel"

                    oCriteria.TableName = oBook.HeaderTableName
                    oCriteria.Code = oCriteria.TableName & oBook.Id.ToString
                    oCriteria.Status = CLS_TabEstInfo.eStatus.Active

                    ' Filtro para llenar el help
                    oCriteria.FilterId = GetFilter_CuentaNivel8(CuentaBookInfo.Name)


                    ' The filter is attached only when the help is created. An existing help found
                    ' by description is returned as stored, so changing the filter logic does not
                    ' affect helps already saved.
                    HelpId = HelpBusiness.Save(oCriteria)
                End If
                Return HelpId
            End If

        Catch exc As Exception
            Throw exc
        End Try
    End Function

    ''' <summary>
    ''' Returns the unfiltered help over the "CuentaFlujo" book, found by the description "Cuentas
    ''' Flujo Efectivo". Returns 0 when that book is missing or its Id is not positive.
    ''' </summary>
    Public Shared Function GetHelp_CuentaFlujo() As Integer
        Try
            Dim oBusinessBook As New CLS_Book
            Dim oBook As CLS_BookInfo = oBusinessBook.GetBook("CuentaFlujo")
            Dim Cuenta As Boolean
            If oBook IsNot Nothing Then
                Cuenta = oBook.Id > 0
            End If

            If Cuenta Then
                Dim HelpBusiness As New CLS_HELP

                Dim oCriteria As New CLS_TabEstInfo
                oCriteria.Description = "Cuentas Flujo Efectivo"
                Dim helps As List(Of CLS_TabEstInfo) = HelpBusiness.FindBy(oCriteria)

                Dim HelpId As Integer
                If helps IsNot Nothing AndAlso helps.Count > 0 Then
                    HelpId = helps(0).Id
                Else

                    'Creamos el nuevo help
                    oCriteria.Field1 = "Cve_Cta_Contable"
                    oCriteria.Field2 = "Nombre_del_Concepto"
                    oCriteria.Field3 = "Tipo_Cuenta"
                    oCriteria.Field4 = "Nivel"

                    oCriteria.Header1 = "Cve_Cta_Contable"
                    oCriteria.Header2 = "Nombre_del_Concepto"
                    oCriteria.Header3 = "Tipo_Cuenta"
                    oCriteria.Header4 = "Nivel"

                    oCriteria.TableName = oBook.HeaderTableName
                    oCriteria.Code = oCriteria.TableName & oBook.Id.ToString
                    oCriteria.Status = CLS_TabEstInfo.eStatus.Active

                    HelpId = HelpBusiness.Save(oCriteria)
                End If
                Return HelpId
            End If

        Catch exc As Exception
            Throw exc
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Appends a new row with key, name, type and level to the HeaderTable of the class dataset and
    ''' returns it. The dr argument is replaced by the new row and, being ByVal, the caller's
    ''' variable is untouched, so the return value is the only handle to the row. Nothing reaches
    ''' the database until the dataset is updated.
    ''' </summary>
    Public Function CreateCtaContable(ByVal dr As DataRow, ByVal CveCtaContable As String, ByVal Descripcion As String, ByVal TipoCuenta As Integer, ByVal NivelSum As Integer) As DataRow
        Try
            Dim _headerRow As DataRow = oDataset.HeaderTable.NewRow
            dr = _headerRow
            dr("Cve_Cta_Contable") = CveCtaContable
            dr("Nombre_del_Concepto") = Descripcion
            dr("Tipo_Cuenta") = TipoCuenta
            dr("Nivel") = NivelSum ' Nivel de la cuenta
            oDataset.HeaderTable.Rows.Add(dr)
            Return dr
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Shows a wait form and runs spActCtasBan for ten fixed account codes, then adjusts the bank's
    ''' complementary cheque accounts. It then queries four more codes, copies each returned key
    ''' into its matching column of the first header row of a dataset over tbCatCuentasContables,
    ''' and saves that dataset.
    ''' </summary>
    Public Sub VerifyCuentasContables()
        Try
            ' These locals shadow the class fields, so the Update at the end saves this dataset,
            ' not the one CreateCtaContable fills.
            Dim oDAL As New CLS_CuentaContableDAL
            Dim oDataset As New CLS_BookDataset(CLS_DB.tbCatCuentasContables)
            Try
                Dim frmSplash As New Form
                Dim frmSplashType As Type = GetType(LORVAVEX.MINETRA.CoreFoundation.WaitForm1)

                ' Shows WaitForm1 over a new form that is never displayed itself. The description
                ' is set only when a default splash manager exists.
                DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(frmSplash, frmSplashType, True, True, False)

                If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Validando información del catálogo de cuentas..")
                End If


                ' Each call passes the five parameters built by GetHashTable, and the calls run
                ' one after another. Any failure stops the rest of the sequence, skips the final
                ' Update and propagates after the wait form is closed.
                SqlHelper.ExecuteStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 1, "1110-01-001", 2, 4), ConnectionString)
                SqlHelper.ExecuteStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 1, "1120-01-001", 2, 4), ConnectionString)
                SqlHelper.ExecuteStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 1, "5151-01-001", 2, 4), ConnectionString)
                SqlHelper.ExecuteStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 1, "5152-01-001", 2, 4), ConnectionString)
                SqlHelper.ExecuteStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 1, "5120-02-001", 2, 4), ConnectionString)

                SqlHelper.ExecuteStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 4, "1111-01-001", 2, 8), ConnectionString)
                SqlHelper.ExecuteStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 2, "1111-01-015", 3, 1), ConnectionString)
                SqlHelper.ExecuteStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 3, "5151-01-005", 2, 8), ConnectionString)
                SqlHelper.ExecuteStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 3, "5151-01-004", 2, 8), ConnectionString)
                SqlHelper.ExecuteStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 3, "5152-01-004", 2, 8), ConnectionString)
                SqlHelper.ExecuteStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 3, "5152-01-003", 2, 8), ConnectionString)

                ' Runs after the fixed procedure calls and before the lookups below, so its saves
                ' happen before those lookups.
                AjustaCtasBancoComplementaria()

                Dim oTable As DataTable
                oTable = SqlHelper.GetTableFromStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 1, "1110-01-015", 2, 8), ConnectionString)
                ' The key is copied only when the result has a Cve_Cta_Contable column and at
                ' least one row; otherwise the target column keeps its value. Writing to
                ' Rows.Item(0) needs the header table to already hold a row at this point.
                Dim CtaDolares As Boolean = oTable.Columns.Contains(CLS_DB.bdCatCuentasContables.Cve_Cta_Contable) AndAlso oTable.Rows.Count > 0
                If CtaDolares Then
                    oDataset.HeaderTable.Rows.Item(0)(CLS_DB.bdCatCuentasContables.Cve_Cta_Contable_DOLARES) = oTable.Rows(0)(CLS_DB.bdCatCuentasContables.Cve_Cta_Contable)
                End If
                ' The same pattern fills the customer-dollars column here and two more columns
                ' below. Each lookup overwrites oTable, so every check reads only its own result.
                oTable = SqlHelper.GetTableFromStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 1, "1120-01-015", 2, 8), ConnectionString)
                Dim CtaCliDolares As Boolean = oTable.Columns.Contains(CLS_DB.bdCatCuentasContables.Cve_Cta_Contable) AndAlso oTable.Rows.Count > 0
                If CtaCliDolares Then
                    oDataset.HeaderTable.Rows.Item(0)(CLS_DB.bdCatCuentasContables.Cve_Cta_Contable_CLIENTES_DOLARES) = oTable.Rows(0)(CLS_DB.bdCatCuentasContables.Cve_Cta_Contable)
                End If
                oTable = SqlHelper.GetTableFromStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 1, "4610-01-001", 2, 8), ConnectionString)
                Dim Cta_Utilidad_Cambiaria As Boolean = oTable.Columns.Contains(CLS_DB.bdCatCuentasContables.Cve_Cta_Contable) AndAlso oTable.Rows.Count > 0
                If Cta_Utilidad_Cambiaria Then
                    oDataset.HeaderTable.Rows.Item(0)(CLS_DB.bdCatCuentasContables.Cve_Cta_Contable_UTILIDAD_CAMBIARIA) = oTable.Rows(0)(CLS_DB.bdCatCuentasContables.Cve_Cta_Contable)
                End If
                oTable = SqlHelper.GetTableFromStoredProcedure(CLS_DB.spActCtasBan, GetHashTable("Cve_Cta_Contable", 1, "5120-02-002", 2, 8), ConnectionString)
                Dim Cta_Perdida_Cambiaria As Boolean = oTable.Columns.Contains(CLS_DB.bdCatCuentasContables.Cve_Cta_Contable) AndAlso oTable.Rows.Count > 0
                If Cta_Perdida_Cambiaria Then
                    oDataset.HeaderTable.Rows.Item(0)(CLS_DB.bdCatCuentasContables.Cve_Cta_Contable_PERDIDA_CAMBIARIA) = oTable.Rows(0)(CLS_DB.bdCatCuentasContables.Cve_Cta_Contable)
                End If


                ' Saves the assignments made to row 0, and is reached only when every call above
                ' succeeded.
                oDataset.Update()
            Catch ex As Exception
                Throw ex
            Finally
                ' Runs on both success and failure so the wait form does not stay open. The
                ' visibility check avoids closing a form that was never shown.
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing AndAlso DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm()
                End If

            End Try

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds the parameter set for spActCtasBan, keyed by CLS_DB's five parameter names in
    ''' argument order. Values keep their types, a string for the two names and integers for the
    ''' rest.
    ''' </summary>
    Private Function GetHashTable(FilterName As String, FilterValue As Integer, MatchName As String, MatchValue As Integer, ConsultaNivel As Integer) As Collections.Hashtable
        Dim HashTable As New Collections.Hashtable
        HashTable.Add(CLS_DB.CtaCtasBan_par1, FilterName)
        HashTable.Add(CLS_DB.CtaCtasBan_par2, FilterValue)
        HashTable.Add(CLS_DB.CtaCtasBan_par3, MatchName)
        HashTable.Add(CLS_DB.CtaCtasBan_par4, MatchValue)
        HashTable.Add(CLS_DB.CtaCtasBan_par5, ConsultaNivel)
        Return HashTable
    End Function

    ''' <summary>
    ''' Finds the account described as "Banco" and walks its child accounts. The "Cheques de
    ''' Terceros" child is saved as non-dollar in category "Disponible" and its code is remembered.
    ''' The "Cheques de Terceros DOLARES" child is saved as dollar in "Disponible", with that
    ''' remembered code as its complementary account.
    ''' </summary>
    Public Sub AjustaCtasBancoComplementaria()
        Try
            Dim DAL As New CLS_CuentaContableDAL

            Dim Cta_Banco As New CLS_CuentaContableInfo
            Dim CveCtaBanco As String = String.Empty
            Dim oDataTable As DataTable = DAL.GetCuentaByDescripcion("Banco")
            Dim HayCtaBan As Boolean
            If oDataTable IsNot Nothing Then
                HayCtaBan = oDataTable.Rows.Count > 0
            End If

            If HayCtaBan Then
                ' Only the first matching row is used.
                Dim dr As DataRow = oDataTable.Rows(0)
                Cta_Banco = GetCuentaInfo(CStr(dr.Item(CLS_CuentaContableInfo.FieldNames.CveCtaContable)))
            End If

            ' Continues only when the lookup produced an account with a non-empty code. If no
            ' "Banco" row exists, Cta_Banco remains the instance created at the start of the
            ' method.
            If Cta_Banco IsNot Nothing AndAlso Not String.IsNullOrEmpty(Cta_Banco.CveCtaContable) Then

                Dim CtasComplementarias As DataTable = DAL.GetCuentasByCtaPadre(Cta_Banco.CveCtaContable)

                If CtasComplementarias IsNot Nothing AndAlso CtasComplementarias.Rows.Count > 0 Then
                    For Each dr As DataRow In CtasComplementarias.Rows
                        Dim CtaCtbleComplemento As New CLS_CuentaContableInfo
                        CtaCtbleComplemento = GetCuentaInfo(CStr(dr.Item(CLS_CuentaContableInfo.FieldNames.CveCtaContable)))

                        ' Passing True to String.Compare makes the match ignore case.
                        If String.Compare(CtaCtbleComplemento.Descripcion, "Cheques de Terceros", True) = 0 Then
                            CveCtaBanco = CtaCtbleComplemento.CveCtaContable
                            CtaCtbleComplemento.CategoriaCuenta = "Disponible"
                            CtaCtbleComplemento.EsDolares = False
                            ' The parent bank account is passed along with the child being saved.
                            Save(CtaCtbleComplemento, Cta_Banco)
                        Else
                            ' The dollar account is handled only after the peso account has set
                            ' CveCtaBanco, so row order matters. If the DOLARES row comes first,
                            ' it is skipped because the code is still empty when it is reached; in
                            ' the reverse order both rows are saved.
                            If String.Compare(CtaCtbleComplemento.Descripcion, "Cheques de Terceros DOLARES", True) = 0 AndAlso Not String.IsNullOrEmpty(CveCtaBanco) Then
                                CtaCtbleComplemento.EsDolares = True
                                CtaCtbleComplemento.CveCtaComplementaria = CveCtaBanco
                                CtaCtbleComplemento.CategoriaCuenta = "Disponible"
                                Save(CtaCtbleComplemento, Cta_Banco)
                            End If
                        End If
                    Next
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

End Class
End Namespace
