' Reads and writes directory configuration records in a header table. The table name is looked up
' on each call by passing the book name to CLS_MAESTRA.GetHeaderTableName. Lookups by key, by code
' and by example build SQL text, run it through SqlHelper, and send each resulting DataRow through
' the DataRow overload of GetDirectoryConfig, the one place where columns are mapped to
' properties. Inserts and updates instead pass field lists to the eBOOK book functions. Every
' method uses the ConnectionString property, which the constructor fills from the global
' configuration; when that is absent, callers must set it before calling anything.
Imports System.Runtime.CompilerServices
Imports Oracle.ManagedDataAccess.Client
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks


Namespace eBook.DataLayer.InternalBooks
Public Class CLS_ContactDirectoryConfigDAL
    ''' <summary>
    ''' Every method passes this key to resolve the table name, and Insert and Update also pass it
    ''' to the eBOOK functions, so changing it points all reads and writes at a different table.
    ''' </summary>
    Public Const BookName As String = "iDirectoryConfig" '$L:"Directory Config"

    Sub New()
        ' The property is overwritten only when the global configuration exists and has a
        ' non-empty system connection string; otherwise ConnectionString stays Nothing.
        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

    Public Property ConnectionString As String

    ''' <summary>
    ''' This overload does the column-to-property mapping for all the others. Unlike the lookup
    ''' overloads, which return Nothing when no row matches, it throws when given a Nothing row.
    ''' </summary>
    Public Function GetDirectoryConfig(ByVal Row As DataRow) As CLS_ContactDirectoryConfigInfo
        If Row IsNot Nothing Then
            Dim DirectoryConfigInfo As New CLS_ContactDirectoryConfigInfo
            With DirectoryConfigInfo
                If Not IsDBNull(Row("Libro_Id")) Then .BookId = Row("Libro_Id")
                ' Codigo and Nombre are assigned without a DBNull check, so these columns are
                ' expected to hold values in every row.
                .Code = Row("Codigo")
                If Not IsDBNull(Row("Descripcion")) Then .Description = Row("Descripcion")
                If Not IsDBNull(Row("CVE_ENC")) Then .Id = Row("CVE_ENC")
                If Not IsDBNull(Row("ES_Publico")) Then .IsPublic = Row("ES_Publico")
                .Name = Row("Nombre")
            End With
            Return DirectoryConfigInfo
        Else
            Throw New Exception("Error desconocido obteniendo configuración del directorio.") '$L:Error retrieving directory config.
        End If
    End Function

    ''' <summary>
    ''' Returns the first matching row mapped to an object, or Nothing when the query returns no
    ''' table or no rows. The numeric Id is written into the SQL text without quotes.
    ''' </summary>
    Public Function GetDirectoryConfig(ByVal Id As Integer) As CLS_ContactDirectoryConfigInfo
        Dim Libro As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim Tabla As String = Libro.GetHeaderTableName(BookName)
        Dim DT As DataTable
        Dim DirectoryConfigInfo As CLS_ContactDirectoryConfigInfo = Nothing
        Dim Query As String = String.Format("SELECT * FROM {0} WHERE {1}={2}", Tabla, "CVE_ENC", Id)

        DT = SqlHelper.ExecuteDatatable(Query, ConnectionString)
        If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then
            DirectoryConfigInfo = GetDirectoryConfig(DT.Rows(0))
        End If

        GetDirectoryConfig = DirectoryConfigInfo
    End Function

    Public Function GetDirectoryConfig(ByVal Code As String) As CLS_ContactDirectoryConfigInfo
        Dim Libro As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim Tabla As String = Libro.GetHeaderTableName(BookName)
        Dim DT As DataTable
        Dim DirectoryConfigInfo As CLS_ContactDirectoryConfigInfo = Nothing
        ' A Nothing code is treated as an empty string, and single quotes are doubled, so a code
        ' such as AB'C is sent as 'AB''C'.
        Dim Query As String = String.Format("SELECT * FROM {0} WHERE {1}='{2}'", Tabla, "Codigo", If(Code, String.Empty).Replace("'", "''"))

        DT = SqlHelper.ExecuteDatatable(Query, ConnectionString)
        If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then
            DirectoryConfigInfo = GetDirectoryConfig(DT.Rows(0))
        End If

        GetDirectoryConfig = DirectoryConfigInfo
    End Function

    ''' <summary>
    ''' Failure is reported only by throwing, never by returning False. Each rule's message is
    ''' prefixed, logged to the console and rethrown as a plain Exception, so the caller sees one
    ''' message per failed check.
    ''' </summary>
    Public Function ConfigurationIsValid(ByVal ConfigurationInfo As CLS_ContactDirectoryConfigInfo) As Boolean
        Try
            If ConfigurationInfo Is Nothing Then Throw New Exception("El objeto 'ContactDirectoryConfigInfo' es nulo.")
            If String.IsNullOrEmpty(ConfigurationInfo.BookId) Then Throw New Exception("El id del libro no es válido")
            If String.IsNullOrEmpty(ConfigurationInfo.Code) Then Throw New Exception("El código del archivo de configuración no es válido")
            If String.IsNullOrEmpty(ConfigurationInfo.Id) Then Throw New Exception("El id del archivo de configuración no es válido")
            If String.IsNullOrEmpty(ConfigurationInfo.Name) Then Throw New Exception("El nombre del archivo de configuración no es válido")

            Return True

        Catch ex As Exception
            Dim msg As String = String.Format("Error en la validación de los datos: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Returns the affected row count. When the table name resolves empty it returns 0 without
    ''' running anything, whereas GetId and FindBy throw in that case.
    ''' </summary>
    Public Function Delete(ByVal ConfigurationID As Integer) As Integer
        Dim Libro As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim Tabla = Libro.GetHeaderTableName(BookName)
        Dim Resultado As Integer
        If Not String.IsNullOrEmpty(Tabla) Then
            Dim Query As String = String.Format("DELETE FROM {0} WHERE {1}={2}", Tabla, "CVE_ENC", ConfigurationID)
            Resultado = SqlHelper.ExecuteNonQuery(Query, ConnectionString)
        End If
        Return Resultado
    End Function

    ''' <summary>
    ''' Writes the same five columns as Insert, targeting the record whose key is
    ''' DirectoryConfigInfo.Id. The return value comes straight from UpdateinBook.
    ''' </summary>
    Public Function Update(ByVal DirectoryConfigInfo As CLS_ContactDirectoryConfigInfo) As Integer
        Try

            Dim lListValueFields As New List(Of Common.DataLayer.CLS_FieldValues)
            With DirectoryConfigInfo
                lListValueFields.Add(New Common.DataLayer.CLS_FieldValues("Libro_Id", .BookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                lListValueFields.Add(New Common.DataLayer.CLS_FieldValues("Codigo", .Code, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                lListValueFields.Add(New Common.DataLayer.CLS_FieldValues("Descripcion", .Description, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                ' IsPublic is stored as the number 1 or 0, which is the value GetSimpleHelpTable
                ' filters on.
                lListValueFields.Add(New Common.DataLayer.CLS_FieldValues("ES_Publico", IIf(.IsPublic, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                lListValueFields.Add(New Common.DataLayer.CLS_FieldValues("Nombre", .Name, eBOOK.DataLayer.ModEnums.FieldType.Texto))
            End With

            ' _ConnectionString is the backing field of the auto-property, so it holds the same
            ' value as ConnectionString.
            Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, lListValueFields, Nothing, DirectoryConfigInfo.Id, _ConnectionString)

        Catch ex As Exception
            Dim msg As String = String.Format("Error actualizando el resgitro en base de datos: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Function Insert(ByVal DirectoryConfigInfo As CLS_ContactDirectoryConfigInfo) As Integer
        Try
            ' Uniqueness of the code is enforced here: a GetId result above 0 means a record with
            ' this code already exists, and the insert is refused by throwing.
            If Not GetId(DirectoryConfigInfo.Code) > 0 Then

                Dim lListValueFields As New List(Of Common.DataLayer.CLS_FieldValues)
                With DirectoryConfigInfo
                    lListValueFields.Add(New Common.DataLayer.CLS_FieldValues("Libro_Id", .BookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    lListValueFields.Add(New Common.DataLayer.CLS_FieldValues("Codigo", .Code, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    lListValueFields.Add(New Common.DataLayer.CLS_FieldValues("Descripcion", .Description, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    lListValueFields.Add(New Common.DataLayer.CLS_FieldValues("ES_Publico", IIf(.IsPublic, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    lListValueFields.Add(New Common.DataLayer.CLS_FieldValues("Nombre", .Name, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                End With

                Return eBOOK.DataLayer.Functions.InsertinBook(BookName, lListValueFields, Nothing, _ConnectionString)
            Else
                Throw New Exception("Ya existe el directorio de contactos")
            End If
        Catch ex As Exception
            Console.WriteLine(String.Format("El directorio de contactos no puede insertarse: {0}", ex.Message))
            ' Both the duplicate-code exception and any failure from InsertinBook are logged, then
            ' rethrown to the caller.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the CVE_ENC key of the record with this code, or 0 when none is found. A Nothing
    ''' scalar leaves val at its default of 0, which is what Insert relies on to allow a new record.
    ''' </summary>
    Public Function GetId(ByVal DirectoryCode As String) As Integer
        Dim Libro As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim Tabla = Libro.GetHeaderTableName(BookName)
        Dim result As Object
        Dim val As Integer
        If Not String.IsNullOrEmpty(Tabla) Then
            Dim Query As String = String.Format("SELECT CVE_ENC FROM {0} WHERE {1}='{2}' ", Tabla, "Codigo", If(DirectoryCode, String.Empty).Replace("'", "''"))
            result = SqlHelper.ExecuteScalar(Query, ConnectionString)
            If result IsNot Nothing Then
                val = result
            End If
        Else
            ' An empty table name is an error here, not a 0 result, so Insert cannot mistake a
            ' lookup failure for a missing record.
            Throw New Exception(String.Format("Error obteniendo el nombre de la tabla relacionada con el libro: {0}", BookName))
        End If
        Return val
    End Function

    Public Function GetSimpleHelpTable() As DataTable
        Dim Libro As New CLS_MAESTRA
        Libro.ConnectionString = ConnectionString
        Dim Tabla As String = Libro.GetHeaderTableName(BookName)
        ' Returns only the key, code and name columns, and only for rows marked public (ES_Publico
        ' = 1).
        Dim Query As String = String.Format("SELECT {0},{1},{2} FROM {3} WHERE {4}={5}", "CVE_ENC", "Codigo", "Nombre", Tabla, "ES_Publico", 1)
        Dim DT As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)

        Return DT
    End Function
    ''' <summary>
    ''' Builds a query by example: each property that differs from a freshly constructed instance
    ''' adds one AND clause, and properties left at their defaults do not filter. IsPublic never
    ''' filters. For example, a probe with only Code set to X produces "WHERE 1=1 and Codigo = 'X'
    ''' order by Codigo".
    ''' </summary>
    Public Function FindBy(ByVal DirectoryConfigInfo As CLS_ContactDirectoryConfigInfo) As List(Of CLS_ContactDirectoryConfigInfo)
        Dim SQL As String
        If DirectoryConfigInfo Is Nothing Then Throw New Exception("No se ha especificado el directorio de contactos para la consulta. [FindBy]")

        SQL = String.Empty
        Dim Original As New CLS_ContactDirectoryConfigInfo
        With DirectoryConfigInfo
            If .BookId <> Original.BookId Then SQL += String.Format(" and {0} = {1}", "Libro_Id", CInt(.BookId))
            ' String properties are compared with their defaults case-insensitively, so a value
            ' that differs from the default only in letter case adds no filter.
            If String.Compare(.Code, Original.Code, True) <> 0 Then SQL += String.Format(" and {0} = '{1}'", "Codigo", Funciones.sqlEscape(.Code))
            If String.Compare(.Description, Original.Description, True) <> 0 Then SQL += String.Format(" and {0} = '{1}'", "Descripcion", Funciones.sqlEscape(.Description))
            If .Id <> Original.Id Then SQL += String.Format(" and {0} = {1}", "CVE_ENC", CInt(.Id))
            If String.Compare(.Name, Original.Name, True) <> 0 Then SQL += String.Format(" and {0} = '{1}'", "Nombre", Funciones.sqlEscape(.Name))

        End With

        Dim Libro As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim Tabla = Libro.GetHeaderTableName(BookName)
        If String.IsNullOrEmpty(Tabla) Then Throw New Exception(String.Format("Error obteniendo el nombre de la tabla relacionada con el libro: {0}", BookName))
        ' The constant 1=1 lets every collected clause begin with " and" whatever subset of
        ' clauses is present.
        Dim query As String = String.Format("SELECT * FROM {0} WHERE 1=1 {1} order by {2}", Tabla, SQL, "Codigo")

        Dim DT As DataTable = SqlHelper.ExecuteDatatable(query, ConnectionString)

        Dim l As New List(Of CLS_ContactDirectoryConfigInfo)
        ' When nothing matches, the method returns an empty list rather than Nothing.
        If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
            For Each Row As DataRow In DT.Rows
                l.Add(GetDirectoryConfig(Row))
            Next
        End If

        FindBy = l

    End Function

    ''' <summary>
    ''' This overload resolves the table from a numeric book id instead of BookName, and returns
    ''' every column and row of that table with no public filter.
    ''' </summary>
    Public Function GetSimpleHelpTable(ByVal Bookid As Integer) As DataTable
        Dim Libro As New CLS_MAESTRA
        Libro.ConnectionString = ConnectionString
        Dim Tabla As String = Libro.GetHeaderTableName(Bookid)
        Dim Query As String = "SELECT * " & String.Format("FROM {0} ", Tabla)
        Dim DT As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)

        Return DT
    End Function
End Class
End Namespace
