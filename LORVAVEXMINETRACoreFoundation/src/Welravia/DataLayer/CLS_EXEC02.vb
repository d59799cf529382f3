' Reads and writes rows of the EJ_CTEXECONF table, which maps an option type to a path and an
' icon, and turns those rows into CLS_OptionTypeInfo objects. Each query is built as a SQL string:
' text values go through PROCNASA.Funciones.sqlEscape, while numeric ids are formatted in
' directly. The two lookup overloads and FindBy all turn rows into objects through
' GetEntityObject(DataRow), so its trimming and null rules apply everywhere. Every public method
' except GetId and GetOptionTypeTable catches any exception, writes a prefixed message to the
' console and throws a new Exception carrying only that message text.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects

Namespace Welravia.DataLayer
Public Class CLS_EXEC02


    ''''' CONNECTION INFO  ''''''''''''''
#Region "Connection Info"

    ''' <summary>
    ''' If [GLOBAL].CONFIG is Nothing, the connection string stays Nothing, and later queries
    ''' receive Nothing as their connection string.
    ''' </summary>
    Public Sub New()
        If Not [GLOBAL].CONFIG Is Nothing Then
            _connectionString = [GLOBAL].CONFIG.WelraviaConnectionString
        End If
    End Sub

    '''<param name="ConnectionString">Specify the string for connection to the DB</param>
    Public Sub New(ConnectionString As String)
        _connectionString = ConnectionString
    End Sub

    ''' <summary>
    ''' Visual Basic gives this auto-property a hidden backing field named _ConnectionString, and
    ''' names are case-insensitive, so the _connectionString used by the constructors and queries is
    ''' this same value.
    ''' </summary>
    Public Property ConnectionString As String


#End Region '''''''''''''''''''''''''''




    Public Function Insert(ExeConfig As CLS_OptionTypeInfo) As Integer
        Try
            If ExeConfig Is Nothing Then Throw New Exception("El parámetro 'ExeConfig' no debe ser Nulo")
            ' The value returned by ExecuteScalar is passed through CInt, so a result that cannot
            ' be converted ends up in the catch block.
            Dim sSql As String = "INSERT INTO EJ_CTEXECONF (EXEC_TYPE,EXEC_PATH,EXEC_ICON) VALUES ('" & PROCNASA.Funciones.sqlEscape(ExeConfig.OptionType) & "','" & PROCNASA.Funciones.sqlEscape(ExeConfig.Path) & "','" & PROCNASA.Funciones.sqlEscape(ExeConfig.Icon) & "')"
            Return CInt(SQL.SQLDisconectedSchema.ExecuteScalar(sSql, _connectionString))
        Catch ex As Exception
            Dim msg As String = String.Format("Error insert {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Function Update(ExeConfig As CLS_OptionTypeInfo) As Integer
        Try
            If ExeConfig Is Nothing Then Throw New Exception("El parámetro 'ExeConfig' no debe ser Nulo")
            ' ExeConfig.Id chooses the row to overwrite; all three text columns are replaced, even
            ' when a property holds an empty string.
            Dim sSql As String = String.Format("UPDATE EJ_CTEXECONF SET EXEC_TYPE='{0}', EXEC_PATH='{1}', EXEC_ICON='{2}' WHERE ID={3}", PROCNASA.Funciones.sqlEscape(ExeConfig.OptionType), PROCNASA.Funciones.sqlEscape(ExeConfig.Path), PROCNASA.Funciones.sqlEscape(ExeConfig.Icon), ExeConfig.Id)
            ' Returns whatever ExecuteNonQuery reports for the statement, which callers can check
            ' to see whether any row matched the Id.
            Return SQL.SQLDisconectedSchema.ExecuteNonQuery(sSql, _connectionString)
        Catch ex As Exception
            Dim msg As String = String.Format("Error update {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Function Delete(ExeConfig As CLS_OptionTypeInfo) As Integer
        Try
            If ExeConfig Is Nothing Then Throw New Exception("El parámetro 'ExeConfig' no debe ser Nulo")
            ' Only ExeConfig.Id is used, so the other properties of the argument do not affect
            ' which row is removed.
            Dim sSql As String = String.Format("DELETE FROM EJ_CTEXECONF WHERE ID={0}", ExeConfig.Id)
            Return SQL.SQLDisconectedSchema.ExecuteNonQuery(sSql, _connectionString)
        Catch ex As Exception
            Dim msg As String = String.Format("Error al eliminar el registro {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Obtiene ejecutable basado en Id
    ''' </summary>
    Public Function GetEntityObject(Id As Integer) As CLS_OptionTypeInfo
        Dim res As CLS_OptionTypeInfo = Nothing
        Try
            Dim _sql As String = String.Format("SELECT ID,EXEC_TYPE,EXEC_PATH,EXEC_ICON FROM EJ_CTEXECONF WHERE ID={0}", Id)
            Dim dt As DataTable = SQL.SQLDisconectedSchema.ExecuteDatatable(_sql, _connectionString)
            ' When no row matches, a new default CLS_OptionTypeInfo is returned instead of
            ' Nothing, so callers cannot test for Nothing to detect a missing record.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Errors raised while converting the row are wrapped twice, giving a message such
                ' as "Error al obtener entity object 'Error al obtener entity object '...''".
                res = GetEntityObject(dt.Rows.Item(0))
            Else
                res = New CLS_OptionTypeInfo
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener entity object '{0}'", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Obtiene ejecutable basado en el nombre del ExeType
    ''' </summary>
    Public Function GetEntityObject(OptionType As String) As CLS_OptionTypeInfo
        Dim res As CLS_OptionTypeInfo = Nothing
        Try
            Dim _sql As String = String.Format("SELECT ID,EXEC_TYPE,EXEC_PATH,EXEC_ICON FROM EJ_CTEXECONF WHERE EXEC_TYPE='{0}'", PROCNASA.Funciones.sqlEscape(OptionType))
            Dim dt As DataTable = SQL.SQLDisconectedSchema.ExecuteDatatable(_sql, _connectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Only the first row is used if several rows share the same EXEC_TYPE.
                res = GetEntityObject(dt.Rows.Item(0))
            Else
                res = New CLS_OptionTypeInfo
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener entity object '{0}'", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return res
    End Function

    Public Function GetEntityObject(Row As DataRow) As CLS_OptionTypeInfo
        Try
            If Row IsNot Nothing Then
                Dim executable As New CLS_OptionTypeInfo
                With executable
                    ' A null ID leaves Id at whatever value the default constructor gives it.
                    If Not IsDBNull(Row("ID")) Then
                        .Id = CInt(Row("ID"))
                    End If
                    ' A DBNull value converts to an empty string through ToString, so null text
                    ' columns become "" rather than raising an error.
                    .OptionType = Row("EXEC_TYPE").ToString.Trim
                    .Path = Row("EXEC_PATH").ToString.Trim
                    .Icon = Row("EXEC_ICON").ToString.Trim
                End With
                Return executable
            Else
                Throw New Exception("No se pudo crear el 'CLS_OptionTypeInfo'")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener entity object '{0}'", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Function GetId(OptionType As String) As Integer
        Dim _sql As String = String.Format("SELECT ID FROM EJ_CTEXECONF WHERE EXEC_TYPE='{0}'", PROCNASA.Funciones.sqlEscape(OptionType))
        ' A missing EXEC_TYPE makes ExecuteScalar return no value, and the CInt conversion then
        ' decides what the caller gets; there is no try block here.
        Return CInt(SqlHelper.ExecuteScalar(_sql, ConnectionString))
    End Function

    Public Function GetOptionTypeTable() As DataTable
        Return SqlHelper.ExecuteDatatable("SELECT ID,EXEC_TYPE,EXEC_PATH,EXEC_ICON FROM EJ_CTEXECONF", _connectionString)
    End Function

    ' -----------------------------------------------------------------------------
    ' Function FindBy
    ' ----------------------------------------------------------------------------- 
    ''' <summary>
    ''' Funcion de busqueda 
    ''' </summary>
    Public Function FindBy(Executable As CLS_OptionTypeInfo) As List(Of CLS_OptionTypeInfo)
        Dim lst As List(Of CLS_OptionTypeInfo) = Nothing
        Dim sKeys As StringBuilder
        Dim dt As DataTable

        Try
            If Executable IsNot Nothing Then
                Dim oNew As New CLS_OptionTypeInfo
                sKeys = New StringBuilder

                ''''' PARAMETERS
                With Executable
                    ' A filter is added only for properties that differ from a freshly constructed
                    ' CLS_OptionTypeInfo, after trimming and upper-casing both sides. The filter
                    ' itself uses the caller's original, untrimmed value. For example, Id 5 and
                    ' OptionType "Edit" with all other properties at their defaults produce "WHERE
                    ' ID = '5' AND  EXEC_TYPE = 'Edit'".
                    If oNew.Icon.Trim.ToUpper <> .Icon.Trim.ToUpper Then
                        sKeys.Append(Keys(sKeys.ToString, "EXEC_ICON", .Icon))
                    End If
                    If oNew.Id <> .Id Then
                        sKeys.Append(Keys(sKeys.ToString, "ID", CStr(.Id)))
                    End If
                    If oNew.Path.Trim.ToUpper <> .Path.Trim.ToUpper Then
                        sKeys.Append(Keys(sKeys.ToString, "EXEC_PATH", .Path))
                    End If
                    If oNew.OptionType.Trim.ToUpper <> .OptionType.Trim.ToUpper Then
                        sKeys.Append(Keys(sKeys.ToString, "EXEC_TYPE", .OptionType))
                    End If
                End With
                ' If no property differs from the defaults, no WHERE clause is added and the query
                ' returns every row in the table.
                If (sKeys.ToString.Trim <> String.Empty) Then
                    sKeys = New StringBuilder(String.Format("WHERE {0}", sKeys.ToString))
                End If
                Dim _sql As String = String.Format("SELECT ID,EXEC_TYPE,EXEC_PATH,EXEC_ICON FROM EJ_CTEXECONF {0}", sKeys)
                dt = SqlHelper.ExecuteDatatable(_sql, _connectionString)

                ' When there are no rows, or when Executable is Nothing, the method returns
                ' Nothing instead of an empty list.
                If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                    lst = New List(Of CLS_OptionTypeInfo)
                    For Each _row As DataRow In dt.Rows
                        lst.Add(GetEntityObject(_row))
                    Next
                    Return lst
                End If
            Else
                Console.WriteLine("No se encontraron registros")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al buscar registros '{0}'", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return lst
    End Function

    ''' -----------------------------------------------------------------------------
    ''' Funcion privada Keys
    ''' -----------------------------------------------------------------------------
    ''' <summary> Permite obtener la condiciones para una consulta
    ''' </summary>
    Private Function Keys(currentKeys As String, fieldName As String, fieldValue As String) As String
        Dim sSql As New StringBuilder

        ' The AND prefix depends only on whether earlier conditions exist, so the first condition
        ' added has no leading operator, whichever field it is.
        If Not String.IsNullOrEmpty(currentKeys) Then
            sSql.Append(" AND ")
        End If
        ' Every value is quoted as a string, numeric ID included, so the comparison relies on the
        ' database converting the quoted text to a number.
        sSql.Append(String.Format(" {0} = '{1}'", fieldName, PROCNASA.Funciones.sqlEscape(fieldValue)))

        Return sSql.ToString
    End Function

End Class
End Namespace
