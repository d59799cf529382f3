' Reads and writes workflow-step rows of the iPasosFlujoDeTrabajo book. Every call resolves the
' physical table name through GetHeaderTableName and builds its SQL text with String.Format before
' running it through SqlHelper. The single-record readers fill a CLS_PasosFlujoDeTrabajoInfo from
' the first returned row, while the _dt and lookup readers return DataTables. Insert and Update
' pass a typed field list to the shared Functions book writers instead of writing SQL. Some
' methods use PROCNASA.GLOBAL.CONFIG.SystemConnectionString directly and others use the
' ConnectionString property, so the global configuration must be loaded before construction unless
' callers set that property themselves. Most failures are written to the console and rethrown with
' a numeric code prefix, while GetFilterByID and GetOrdenPasoById return Nothing instead.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBOOK.DataLayer.InternalBooks
Public Class CLS_PasosFlujoDeTrabajoDAL
#Region "Constantes"
    ''' <summary>
    ''' Logical book key passed to GetHeaderTableName to find the real table, and to InsertinBook
    ''' and UpdateinBook to choose the target book.
    ''' </summary>
    Public Const BookName As String = "iPasosFlujoDeTrabajo"
    Public Const SubSetName As String = "SubSet-iPasosFlujoDeTrabajo"
#End Region
#Region " Propiedades "
    ''' <summary>
    ''' Used by Delete and every lookup method from GetSimpleHelpTable down, while the entity
    ''' readers, Insert and Update read the global configuration directly.
    ''' </summary>
    Public Property ConnectionString As String

#End Region
#Region " Métodos Generador "

    ''' <summary>
    ''' Copies the system connection string only when the configuration object exists and its string
    ''' is non-empty; otherwise ConnectionString stays Nothing until a caller assigns it.
    ''' </summary>
    Public Sub New()
        If (Not PROCNASA.GLOBAL.CONFIG Is Nothing) AndAlso (Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)) Then
            Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Returns the rows whose Id matches, or Nothing when the query yields no table or an empty
    ''' one, so callers test for Nothing rather than for Rows.Count = 0.
    ''' </summary>
    Public Function GetEntityObject_dt(Id As Integer) As DataTable
        Try
            Dim ds As DataTable
            Dim strSQLTableName As String = GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            ' With table name T and Id 15 this becomes "SELECT * FROM T WHERE T.Id = 15"; the
            ' integer parameter keeps the value numeric in the text.
            Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE {0}.Id = {1}", strSQLTableName, Id)
            ds = SqlHelper.ExecuteDatatable(strSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            ' Nested If guards the Rows access, so a Nothing table never reaches Rows.Count.
            Dim hasRows As Boolean = If(ds Is Nothing, False, If(ds.Rows.Count > 0, True, False))
            If hasRows Then
                Return ds
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Dim strError As String
            ' The original exception type and stack are not carried over; callers receive a plain
            ' Exception whose message is "Error 91000 - " followed by the inner message.
            strError = String.Format("Error 91000 - {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Same contract as the Id overload, but over the whole table: Nothing when empty, otherwise
    ''' every row.
    ''' </summary>
    Public Function GetEntityObject_dt() As DataTable
        Try
            Dim ds As DataTable
            Dim strSQLTableName As String = GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim strSQL As String = String.Format("SELECT * FROM {0}", strSQLTableName)
            ds = SqlHelper.ExecuteDatatable(strSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim hasRows As Boolean = If(ds Is Nothing, False, If(ds.Rows.Count > 0, True, False))
            If hasRows Then
                Return ds
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Dim strError As String
            strError = String.Format("Error 91000 - {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

     ''' <summary>
     ''' Looks up by cycle rather than by Id and maps only the first row, so when a cycle has
     ''' several steps the one returned depends on the database's row order, since no ORDER BY is
     ''' given.
     ''' </summary>
     Public Function GetEntityObject(ByVal IdCiclo As Integer) As CLS_PasosFlujoDeTrabajoInfo
        Try
            Dim ds As DataTable
            ' dr is created up front so that a query with no rows still returns an instance
            ' holding only default values, never Nothing, unlike the _dt readers.
            Dim dr As New CLS_PasosFlujoDeTrabajoInfo
            Dim EntityObject As CLS_PasosFlujoDeTrabajoInfo
            Dim strSQLTableName As String = GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim strSQL As String = _
                String.Format("SELECT * FROM {0} WHERE IdCiclo = {1}", strSQLTableName, IdCiclo)

            ds = SqlHelper.ExecuteDatatable(strSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            ' EntityObject is an alias of dr, so each IIf fallback below writes a property's
            ' current default back onto itself when the column is DBNull.
            EntityObject = dr
            Dim hasRows As Boolean = If(ds Is Nothing, False, If(ds.Rows.Count > 0, True, False))
            If hasRows Then
                ' IIf evaluates both branches before choosing, so ds.Rows(0)("Id") is read even
                ' when it is DBNull; only the selected value is assigned, through late-bound
                ' conversion to the property's type.
                dr.Id = IIf(IsDBNull(ds.Rows(0)("Id")), EntityObject.Id, ds.Rows(0)("Id"))
                dr.IdCiclo = IIf(IsDBNull(ds.Rows(0)("IdCiclo")), EntityObject.IdCiclo, ds.Rows(0)("IdCiclo"))
                dr.ClavePaso = IIf(IsDBNull(ds.Rows(0)("ClavePaso")), EntityObject.ClavePaso, ds.Rows(0)("ClavePaso"))
                dr.Nombre = IIf(IsDBNull(ds.Rows(0)("Nombre")), EntityObject.Nombre, ds.Rows(0)("Nombre"))
                dr.Descripcion = IIf(IsDBNull(ds.Rows(0)("Descripcion")), EntityObject.Descripcion, ds.Rows(0)("Descripcion"))
                dr.OrdenDelPaso = IIf(IsDBNull(ds.Rows(0)("OrdenDelPaso")), EntityObject.OrdenDelPaso, ds.Rows(0)("OrdenDelPaso"))
                dr.PermiteImportarDocto = IIf(IsDBNull(ds.Rows(0)("PermiteImportarDocto")), EntityObject.PermiteImportarDocto, ds.Rows(0)("PermiteImportarDocto"))
                dr.DigitalizaParaFirmar = IIf(IsDBNull(ds.Rows(0)("DigitalizaParaFirmar")), EntityObject.DigitalizaParaFirmar, ds.Rows(0)("DigitalizaParaFirmar"))
            End If
            ' Clearing the alias does not affect dr, which is what the method returns.
            EntityObject = Nothing
            Return dr
        Catch ex As Exception
            Dim strError As String
            strError = String.Format("Error 91000 - {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Despite the name, the filter is on the Id column; the mapping and the empty-result default
    ''' are the same as in GetEntityObject(IdCiclo).
    ''' </summary>
    Public Function GetEntityObjectByNumDoc(ByVal Id As Integer) As CLS_PasosFlujoDeTrabajoInfo
        Try
            Dim ds As DataTable
            Dim dr As New CLS_PasosFlujoDeTrabajoInfo
            Dim EntityObject As CLS_PasosFlujoDeTrabajoInfo
            Dim strSQLTableName As String = GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim strSQL As String = _
                String.Format("SELECT * FROM {0} WHERE Id = {1}", strSQLTableName, Id)

            ds = SqlHelper.ExecuteDatatable(strSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            EntityObject = dr
            Dim hasRows As Boolean = If(ds Is Nothing, False, If(ds.Rows.Count > 0, True, False))
            If hasRows Then
                dr.Id = IIf(IsDBNull(ds.Rows(0)("Id")), EntityObject.Id, ds.Rows(0)("Id"))
                dr.IdCiclo = IIf(IsDBNull(ds.Rows(0)("IdCiclo")), EntityObject.IdCiclo, ds.Rows(0)("IdCiclo"))
                dr.ClavePaso = IIf(IsDBNull(ds.Rows(0)("ClavePaso")), EntityObject.ClavePaso, ds.Rows(0)("ClavePaso"))
                dr.Nombre = IIf(IsDBNull(ds.Rows(0)("Nombre")), EntityObject.Nombre, ds.Rows(0)("Nombre"))
                dr.Descripcion = IIf(IsDBNull(ds.Rows(0)("Descripcion")), EntityObject.Descripcion, ds.Rows(0)("Descripcion"))
                dr.OrdenDelPaso = IIf(IsDBNull(ds.Rows(0)("OrdenDelPaso")), EntityObject.OrdenDelPaso, ds.Rows(0)("OrdenDelPaso"))
                dr.PermiteImportarDocto = IIf(IsDBNull(ds.Rows(0)("PermiteImportarDocto")), EntityObject.PermiteImportarDocto, ds.Rows(0)("PermiteImportarDocto"))
                dr.DigitalizaParaFirmar = IIf(IsDBNull(ds.Rows(0)("DigitalizaParaFirmar")), EntityObject.DigitalizaParaFirmar, ds.Rows(0)("DigitalizaParaFirmar"))
            End If
            EntityObject = Nothing
            Return dr
        Catch ex As Exception
            Dim strError As String
            strError = String.Format("Error 91000 - {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Finds a step by its position within a cycle: Paso 2 and IdCiclo 5 give "WHERE OrdenDelPaso =
    ''' 2 AND IdCiclo = 5", and only the first matching row is mapped.
    ''' </summary>
    Public Function GetEntityObjectByOrdenPaso(Paso As Integer, ByVal IdCiclo As Integer) As CLS_PasosFlujoDeTrabajoInfo
        Try
            Dim ds As DataTable
            Dim dr As New CLS_PasosFlujoDeTrabajoInfo
            Dim EntityObject As CLS_PasosFlujoDeTrabajoInfo
            Dim strSQLTableName As String = GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim strSQL As String = _
                String.Format("SELECT * FROM {0} WHERE OrdenDelPaso = {1} AND IdCiclo = {2}", strSQLTableName, Paso, IdCiclo)

            ds = SqlHelper.ExecuteDatatable(strSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            EntityObject = dr
            Dim hasRows As Boolean = If(ds Is Nothing, False, If(ds.Rows.Count > 0, True, False))
            If hasRows Then
                dr.Id = IIf(IsDBNull(ds.Rows(0)("Id")), EntityObject.Id, ds.Rows(0)("Id"))
                dr.IdCiclo = IIf(IsDBNull(ds.Rows(0)("IdCiclo")), EntityObject.IdCiclo, ds.Rows(0)("IdCiclo"))
                dr.ClavePaso = IIf(IsDBNull(ds.Rows(0)("ClavePaso")), EntityObject.ClavePaso, ds.Rows(0)("ClavePaso"))
                dr.Nombre = IIf(IsDBNull(ds.Rows(0)("Nombre")), EntityObject.Nombre, ds.Rows(0)("Nombre"))
                dr.Descripcion = IIf(IsDBNull(ds.Rows(0)("Descripcion")), EntityObject.Descripcion, ds.Rows(0)("Descripcion"))
                dr.OrdenDelPaso = IIf(IsDBNull(ds.Rows(0)("OrdenDelPaso")), EntityObject.OrdenDelPaso, ds.Rows(0)("OrdenDelPaso"))
                dr.PermiteImportarDocto = IIf(IsDBNull(ds.Rows(0)("PermiteImportarDocto")), EntityObject.PermiteImportarDocto, ds.Rows(0)("PermiteImportarDocto"))
                dr.DigitalizaParaFirmar = IIf(IsDBNull(ds.Rows(0)("DigitalizaParaFirmar")), EntityObject.DigitalizaParaFirmar, ds.Rows(0)("DigitalizaParaFirmar"))
            End If
            EntityObject = Nothing
            Return dr
        Catch ex As Exception
            Dim strError As String
            strError = String.Format("Error 91000 - {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole table but maps only its first row, so which step comes back is decided by
    ''' the database; an empty table yields a default instance.
    ''' </summary>
    Public Function GetEntityObject() As CLS_PasosFlujoDeTrabajoInfo
        Try
            Dim ds As DataTable
            Dim dr As New CLS_PasosFlujoDeTrabajoInfo
            Dim EntityObject As CLS_PasosFlujoDeTrabajoInfo
            Dim strSQLTableName As String = GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim strSQL As String = String.Format("SELECT * FROM {0}", strSQLTableName)

            ds = SqlHelper.ExecuteDatatable(strSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            EntityObject = dr
            Dim hasRows As Boolean = If(ds Is Nothing, False, If(ds.Rows.Count > 0, True, False))
            If hasRows Then
                dr.Id = IIf(IsDBNull(ds.Rows(0)("Id")), EntityObject.Id, ds.Rows(0)("Id"))
                dr.IdCiclo = IIf(IsDBNull(ds.Rows(0)("IdCiclo")), EntityObject.IdCiclo, ds.Rows(0)("IdCiclo"))
                dr.ClavePaso = IIf(IsDBNull(ds.Rows(0)("ClavePaso")), EntityObject.ClavePaso, ds.Rows(0)("ClavePaso"))
                dr.Nombre = IIf(IsDBNull(ds.Rows(0)("Nombre")), EntityObject.Nombre, ds.Rows(0)("Nombre"))
                dr.Descripcion = IIf(IsDBNull(ds.Rows(0)("Descripcion")), EntityObject.Descripcion, ds.Rows(0)("Descripcion"))
                dr.OrdenDelPaso = IIf(IsDBNull(ds.Rows(0)("OrdenDelPaso")), EntityObject.OrdenDelPaso, ds.Rows(0)("OrdenDelPaso"))
                dr.PermiteImportarDocto = IIf(IsDBNull(ds.Rows(0)("PermiteImportarDocto")), EntityObject.PermiteImportarDocto, ds.Rows(0)("PermiteImportarDocto"))
                dr.DigitalizaParaFirmar = IIf(IsDBNull(ds.Rows(0)("DigitalizaParaFirmar")), EntityObject.DigitalizaParaFirmar, ds.Rows(0)("DigitalizaParaFirmar"))
            End If
            EntityObject = Nothing
            Return dr
        Catch ex As Exception
            Dim strError As String
            strError = String.Format("Error 91000 - {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Maps a row the caller already holds without querying. A Nothing row yields a default
    ''' instance, and any column missing from the row's table throws, because no Try is present.
    ''' </summary>
    Public Function GetEntityObject_dr(Row As DataRow) As CLS_PasosFlujoDeTrabajoInfo
        Dim dr As New CLS_PasosFlujoDeTrabajoInfo
        If Not Row Is Nothing Then
            With dr
                ' Id is the only field left untouched when null, so it keeps the instance default.
                If Not IsDBNull(Row("Id")) Then .Id = Row("Id")
                ' Null columns fall back to an empty string here and for the text fields, to 1 for
                ' OrdenDelPaso, and to False for both flags, unlike the query readers, which keep
                ' the instance defaults.
                .IdCiclo = If(Not IsDBNull(Row("IdCiclo")), Row("IdCiclo"), String.Empty)
                .ClavePaso = If(Not IsDBNull(Row("ClavePaso")), Row("ClavePaso"), String.Empty)
                .Nombre = If(Not IsDBNull(Row("Nombre")), Row("Nombre"), String.Empty)
                .Descripcion = If(Not IsDBNull(Row("Descripcion")), Row("Descripcion"), String.Empty)
                .OrdenDelPaso = If(Not IsDBNull(Row("OrdenDelPaso")), Row("OrdenDelPaso"), 1)
                .PermiteImportarDocto = If(Not IsDBNull(Row("PermiteImportarDocto")), Row("PermiteImportarDocto"), False)
                .DigitalizaParaFirmar = If(Not IsDBNull(Row("DigitalizaParaFirmar")), Row("DigitalizaParaFirmar"), False)
            End With
        End If
        Return dr
    End Function


    ''' <summary>
    ''' Returns whatever Functions.InsertinBook reports for the new record. Id is not in the field
    ''' list, so its value on EntityObject is ignored.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As CLS_PasosFlujoDeTrabajoInfo) As Integer
        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    Dim FieldList As New List(Of CLS_FieldValues)
                    ' The FieldType tag on each entry tells the book writer how to treat the
                    ' value: IdCiclo and ClavePaso as Clave, the two texts as Texto, the order as
                    ' Numero, and the two flags as SiNo.
                    FieldList.Add(New CLS_FieldValues("IdCiclo", .IdCiclo, ModEnums.FieldType.Clave))
                    FieldList.Add(New CLS_FieldValues("ClavePaso", .ClavePaso, ModEnums.FieldType.Clave))
                    FieldList.Add(New CLS_FieldValues("Nombre", .Nombre, ModEnums.FieldType.Texto))
                    FieldList.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Texto))
                    FieldList.Add(New CLS_FieldValues("OrdenDelPaso", .OrdenDelPaso, ModEnums.FieldType.Numero))
                    FieldList.Add(New CLS_FieldValues("PermiteImportarDocto", .PermiteImportarDocto, ModEnums.FieldType.SiNo))
                    FieldList.Add(New CLS_FieldValues("DigitalizaParaFirmar", .DigitalizaParaFirmar, ModEnums.FieldType.SiNo))
                    Insert = Functions.InsertinBook(BookName, FieldList, Nothing, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                End With
            Else
                ' This exception is caught by the handler below, so the caller sees "Error 91002 -
                ' Error 91010 - No EntityObject.".
                Throw New Exception("Error 91010 - No EntityObject.")
            End If
        Catch ex As Exception
            Dim strError As String
            strError = String.Format("Error 91002 - {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Sends the same seven fields as Insert and identifies the target record by EntityObject.Id,
    ''' passed separately to UpdateinBook; the return value is whatever that call reports.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_PasosFlujoDeTrabajoInfo) As Integer
        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    Dim FieldList As New List(Of CLS_FieldValues)
                    FieldList.Add(New CLS_FieldValues("IdCiclo", .IdCiclo, ModEnums.FieldType.Clave))
                    FieldList.Add(New CLS_FieldValues("ClavePaso", .ClavePaso, ModEnums.FieldType.Clave))
                    FieldList.Add(New CLS_FieldValues("Nombre", .Nombre, ModEnums.FieldType.Texto))
                    FieldList.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Texto))
                    FieldList.Add(New CLS_FieldValues("OrdenDelPaso", .OrdenDelPaso, ModEnums.FieldType.Numero))
                    FieldList.Add(New CLS_FieldValues("PermiteImportarDocto", .PermiteImportarDocto, ModEnums.FieldType.SiNo))
                    FieldList.Add(New CLS_FieldValues("DigitalizaParaFirmar", .DigitalizaParaFirmar, ModEnums.FieldType.SiNo))
                    Update = Functions.UpdateinBook(BookName, FieldList, Nothing, .Id, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                End With
            Else
                ' Caught below like every other failure here, so the message reaches the caller as
                ' "Error 91022 - Error 91010 - No EntityObject.".
                Throw New Exception("Error 91010 - No EntityObject.")
            End If
        Catch ex As Exception
            Dim strError As String
            strError = String.Format("Error 91022 - {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Returns SqlHelper.ExecuteNonQuery's result unchanged. There is no Try here, so exceptions
    ''' reach the caller without a code prefix or console output.
    ''' </summary>
    Public Function Delete(Id As Integer) As Integer
        Dim intResultado As Integer
        Dim strTableName As String = GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        Dim strSQL As String = String.Format("DELETE FROM {0} WHERE {0}.Id = {1}", strTableName, Id)
        ' Runs on Me.ConnectionString, so it depends on the constructor having found a configured
        ' connection string, or on a caller having set the property.
        intResultado = SqlHelper.ExecuteNonQuery(strSQL, Me.ConnectionString)
        Return intResultado
    End Function

    ''' <summary>
    ''' Returns all steps of one cycle as SqlHelper gives them, with no conversion of an empty table
    ''' to Nothing; CicloId 3 gives "SELECT * FROM T WHERE IdCiclo=3".
    ''' </summary>
    Public Function GetSimpleHelpTable(CicloId As Integer) As DataTable
        Try
            Dim SQLString As String
            Dim dtData As DataTable
            Dim EntityObject As New CLS_PasosFlujoDeTrabajoInfo
            Dim strTableName As String = GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            SQLString = String.Format("SELECT * FROM {0} WHERE {1}={2}", strTableName, "IdCiclo", CicloId)
            dtData = SqlHelper.ExecuteDatatable(SQLString, Me.ConnectionString)
            Return dtData
        Catch ex As Exception
            Dim strError As String
            strError = String.Format("Error 91650 - {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Queries the cycle table iCiclosDeTrabajo, not the steps book, in three dependent steps: the
    ''' cycle Id for the client, then that cycle's highest group, then the cycle rows for that
    ''' client and group.
    ''' </summary>
    Public Function GetFilterSimpleHelpTable(CicloId As Integer) As DataTable
        Try
            Dim strSQLTable As String = GetHeaderTableName("iCiclosDeTrabajo", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim strIdCiclosGrupos As String = GetHeaderTableName("iCiclosGrupos", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim SQLString As String
            Dim dtData As DataTable
            Dim intiD As Integer
            Dim IdGrupo As Integer
            ' ExecuteScalar takes the first column of the first row, so if several cycles share
            ' the IdCliente only one Id is used; the result is converted implicitly to Integer.
            intiD = SqlHelper.ExecuteScalar(String.Format("SELECT Id FROM {0} WHERE IdCliente={1}", strSQLTable, CicloId.ToString), Me.ConnectionString)
            ' Max picks the highest IdGrupo recorded for that cycle in iCiclosGrupos, so only the
            ' latest group is used in the final filter.
            IdGrupo = SqlHelper.ExecuteScalar(String.Format("SELECT Max(IdGrupo) FROM {0} WHERE IdCiclo={1}", strIdCiclosGrupos, intiD), Me.ConnectionString)
            Dim EntityObject As New CLS_PasosFlujoDeTrabajoInfo


            ' Placeholder {1} is not referenced, so the final query reads only the cycle table.
            ' For example CicloId 7 with a maximum group of 3 gives "WHERE IdCliente=7 AND
            ' IdGrupo=3".
            SQLString = String.Format("SELECT * FROM {0} WHERE IdCliente={2} AND IdGrupo={3} ", strSQLTable, strIdCiclosGrupos, CicloId.ToString, IdGrupo.ToString)
            dtData = SqlHelper.ExecuteDatatable(SQLString, Me.ConnectionString)
            Return dtData
        Catch ex As Exception
            Dim strError As String
            strError = String.Format("Error 91650 - {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Same two-step resolution as GetFilterSimpleHelpTable, with the cycle row's Id also required
    ''' to equal FilterId. FilterId is ByRef, but no statement here assigns it.
    ''' </summary>
    Public Function GetFilterByID(CicloId As Integer, ByRef FilterId As Integer) As DataTable
        Dim dtData As DataTable = Nothing

        Try
            Dim strSQLTable As String = GetHeaderTableName("iCiclosDeTrabajo", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim strIdCiclosGrupos As String = GetHeaderTableName("iCiclosGrupos", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim intiD As Integer
            Dim IdGrupo As Integer
            intiD = SqlHelper.ExecuteScalar(String.Format("SELECT Id FROM {0} WHERE IdCliente={1}", strSQLTable, CicloId.ToString), Me.ConnectionString)
            IdGrupo = SqlHelper.ExecuteScalar(String.Format("SELECT Max(IdGrupo) FROM {0} WHERE IdCiclo={1}", strIdCiclosGrupos, intiD), Me.ConnectionString)

            ' Format indices {2}, {3} and {4} carry CicloId, FilterId and the group, while {1} is
            ' passed but not used in the text.
            Dim SQLString As String = String.Format("SELECT * FROM {0} Where IdCliente={2} AND Id = {3} AND IdGrupo={4}", strSQLTable, strIdCiclosGrupos, CicloId, FilterId, IdGrupo.ToString)
            dtData = SqlHelper.ExecuteDatatable(SQLString, Me.ConnectionString)

        Catch
        End Try

        ' Any failure in the lookups or the query is discarded by the empty Catch, so the caller
        ' gets Nothing rather than an exception.
        Return dtData

    End Function

    ''' <summary>
    ''' Finds the step rows that sit at the signer group's step position in its cycle; CicloId 4
    ''' with PasoFlujoTrabajo 2 gives "WHERE IdCiclo=4 AND OrdenDelPaso = 2".
    ''' </summary>
    Public Function GetOrdenPasoById(GrupoFirmante As CLS_GruposFirmantesInfo) As DataTable
        Dim dtData As DataTable = Nothing
        Try
            Dim strTableName As String = GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim SQLString As String = String.Format("SELECT * FROM {0} Where {1}={3} AND {2} = {4}", _
                                             strTableName, "IdCiclo", "OrdenDelPaso", GrupoFirmante.CicloId, GrupoFirmante.PasoFlujoTrabajo)
            dtData = SqlHelper.ExecuteDatatable(SQLString, Me.ConnectionString)

        Catch
        End Try
        ' Nothing is returned both when GrupoFirmante is Nothing, through the swallowed
        ' NullReferenceException, and when the query fails.
        Return dtData
    End Function

    ''' <summary>
    ''' Returns the steps of a cycle whose ClavePaso appears for the user with the given initials,
    ''' ordered by OrdenDelPaso then Nombre, or Nothing when none match.
    ''' </summary>
    Public Function GetWorkFlowStep(Iniciales As String, CicloId As Integer) As DataTable
        Try
            Dim dt As DataTable = Nothing
            Dim strSQLTableName As String = GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim strSQLTable_Usuarios As String = GetHeaderTableName("iUsuarios", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim strSQLTable_GruposUsuario As String = GetHeaderTableName("iGruposUsuarios", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            ' With the indices filled in, the subquery joins the users table to the user-group
            ' table on Id = IdUsuario, keeps the rows where Iniciales matches, and is correlated
            ' with the outer step through IdCiclo = CicloId. Argument {4} is not referenced.
            Dim SQLString As String = _
            String.Format("SELECT  * FROM {5} WHERE {5}.{0} IN (SELECT recUsuarios.{0} FROM {2} recUsuarios INNER JOIN {3} recFirmantes ON recUsuarios.Id = recFirmantes.IdUsuario WHERE recUsuarios.{6}={7}{8}{9} AND {5}.{11} ={10}) AND {11} = {5}.{11} ORDER BY {1}, {12}",
            "ClavePaso", "OrdenDelPaso", strSQLTable_Usuarios, strSQLTable_GruposUsuario, "Clave", strSQLTableName, "Iniciales", "'", If(Iniciales, String.Empty).Replace("'", "''"), "'", CicloId, "IdCiclo", "Nombre")
            dt = SqlHelper.ExecuteDatatable(SQLString, Me.ConnectionString)
            If (Not dt Is Nothing) AndAlso (dt.Rows.Count > 0) Then
                Return dt
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Dim strError As String
            strError = String.Format("Error 76500 - {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Returns the distinct Clave values of the user-group rows that link the user with these
    ''' initials to work groups that the same user created for client CicloId, or Nothing when there
    ''' are none.
    ''' </summary>
    Public Function GetGruposUsuario(Iniciales As String, CicloId As Integer) As DataTable
        Try
            Dim dt As DataTable = Nothing
            Dim strSQLTable_Usuarios As String = GetHeaderTableName("iUsuarios", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim strSQLTable_GruposUsuario As String = GetHeaderTableName("iGruposUsuarios", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            ' iGruposDeTrabajo is written into the SQL literally rather than resolved through
            ' GetHeaderTableName, unlike the other two tables. The initials literal is built twice
            ' from the same escaped {5}{6}{7} arguments.
            Dim SQLString As String = String.Format("SELECT  DISTINCT {4}.{0} FROM {3} INNER JOIN {4} ON {3}.Id = {4}.IdUsuario  WHERE {3}.Iniciales={5}{6}{7} AND {4}.IdGrupo IN ( SELECT {2}.Id FROM {2} INNER JOIN {3} ON {3}.Id = {2}.UsuarioCreador WHERE {3}.Iniciales={5}{6}{7} AND {2}.IdCliente = {8})",
                "Clave", "Nombre", "iGruposDeTrabajo", strSQLTable_Usuarios, strSQLTable_GruposUsuario, "'", If(Iniciales, String.Empty).Replace("'", "''"), "'", CicloId)
            dt = SqlHelper.ExecuteDatatable(SQLString, Me.ConnectionString)
            If (Not dt Is Nothing) AndAlso (dt.Rows.Count > 0) Then
                Return dt
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Dim strError As String
            strError = String.Format("Error 79000 - {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function


    ''' <summary>
    ''' Is True when the group has a step in the cycle that is linked by ClavePaso = Clave and
    ''' either carries a Digitalizador flag of 1 or has DigitalizaParaFirmar set.
    ''' </summary>
    Public Function GetDigitalizadorActive(IdCiclo As Integer, IdGrupo As Integer) As Boolean
        Try

            Dim strSQLTableNamePasos As String = GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim strSQLTable_GruposUsuario As String = GetHeaderTableName("iGruposUsuarios", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            ' Digitalizador is not qualified with a table name, so it binds to whichever joined
            ' table has that column.
            Dim Consulta As String = _
                String.Format("SELECT 1 FROM {2} INNER JOIN {3} ON {2}.ClavePaso = {3}.Clave  WHERE {2}.IdCiclo={0} AND {3}.IdGrupo = {1} AND ( Digitalizador=1 OR {2}.DigitalizaParaFirmar=1)", _
                IdCiclo, IdGrupo, strSQLTableNamePasos, strSQLTable_GruposUsuario)
            Dim resultado As Boolean
            ' The scalar 1 converts to True through implicit conversion; the result for a query
            ' with no row depends on what ExecuteScalar returns for an empty result.
            resultado = SqlHelper.ExecuteScalar(Consulta, Me.ConnectionString)
            Return resultado
        Catch ex As Exception
            Dim strError As String
            strError = String.Format("Error 76701 - {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function
    ''' <summary>
    ''' Narrower than GetDigitalizadorActive, since only DigitalizaParaFirmar counts and
    ''' Digitalizador is ignored. Because the WHERE clause already requires the flag to be 1, any
    ''' row found yields True.
    ''' </summary>
    Public Function GetPermisoFirmaDigit(IdCiclo As Integer, IdGrupo As Integer) As Boolean
        Try

            Dim strSQLTableNamePasos As String = GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim strSQLTable_GruposUsuario As String = GetHeaderTableName("iGruposUsuarios", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim Consulta As String = _
                String.Format("SELECT {2}.DigitalizaParaFirmar FROM {2} INNER JOIN {3} ON {2}.ClavePaso = {3}.Clave  WHERE {2}.IdCiclo={0} AND {3}.IdGrupo = {1} AND {2}.DigitalizaParaFirmar=1 ", _
                IdCiclo, IdGrupo, strSQLTableNamePasos, strSQLTable_GruposUsuario)

            Dim resultado As Boolean
            resultado = SqlHelper.ExecuteScalar(Consulta, Me.ConnectionString)
            Return resultado
        Catch ex As Exception
            Dim strError As String
            ' Uses the same 76701 code as GetDigitalizadorActive, so the logged text alone does
            ' not show which of the two checks failed.
            strError = String.Format("Error 76701 - {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function


#End Region

End Class
End Namespace
