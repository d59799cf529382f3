' Reads, writes and searches stored database connection records, turning table rows into
' CLS_DatabaseConnectionInfo objects and field lists back into rows. Every read first asks for the
' table name registered under BookName and queries only when a non-empty name comes back. All
' row-to-object mapping goes through the DataRow overload of GetEntityObject. The Id lookup and
' FindBy run on the global system connection string, while the ProgramName/SectionName lookup uses
' the instance ConnectionString, which the constructor fills from the global config when it can.
' Insert and Update hand field lists to Functions instead of building SQL, and GetConnectionString
' turns a loaded record into a connection string.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.ACCIONES
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common

Namespace eBOOK.DataLayer.InternalBooks
    Public Class CLS_DatabaseConnection
        ''' <summary>
        ''' Key passed to GetHeaderTableName, InsertinBook and UpdateinBook to find the table for
        ''' these records, so changing it points every method at a different table.
        ''' </summary>
        Public Const BookName As String = "iDBConnection"

        ''' <summary>
        ''' Read only by the ProgramName/SectionName overload of GetEntityObject, both for the
        ''' table-name lookup and for the query; the Shared methods ignore it.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            ' When the global config is missing or its system connection string is empty,
            ' ConnectionString stays Nothing, so callers must assign it before using the instance
            ' lookup.
            If PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Returns Nothing when no table name is found or no row has this Id; when several rows
        ''' match, only the first is mapped.
        ''' </summary>
        Public Shared Function GetEntityObject(Id As Long) As CLS_DatabaseConnectionInfo
            Dim sTableName As String
            Dim oDT As DataTable
            Dim oItem As CLS_DatabaseConnectionInfo = Nothing

            Try
                With New CLS_MAESTRA
                    sTableName = .GetHeaderTableName(BookName)
                    If sTableName IsNot Nothing AndAlso (sTableName.Trim <> String.Empty) Then
                        ' Id is a Long, so it goes into the WHERE clause unquoted; for example, Id
                        ' 42 gives a condition of the Id column equal to 42.
                        Dim sSQL As String = String.Format("SELECT * FROM {0} WHERE {1}={2}", sTableName, CLS_DatabaseConnectionInfo.FieldName.Id, Id)

                        ' Runs on the global system connection string rather than the instance
                        ' property, which is what lets this overload be Shared.
                        oDT = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(sSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

                        If oDT IsNot Nothing AndAlso oDT.Rows.Count > 0 Then
                            Dim oRow As DataRow = oDT.Rows(0)

                            oItem = GetEntityObject(oRow)
                        End If
                    End If
                End With
            Catch ex As Exception
                ' The error is written to the console and then rethrown, so callers still see the
                ' failure.
                Console.WriteLine(String.Format("DatabaseConnection.GetEntityObject(): {0}", ex.Message))
                Throw ex
            End Try

            Return oItem
        End Function

        ''' <summary>
        ''' Se obtiene la información de la Bd para un PrograName y SectionName
        ''' </summary>
        ''' <param name="ProgramName"></param>
        ''' <param name="SectionName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetEntityObject(ProgramName As String, SectionName As String) As CLS_DatabaseConnectionInfo
            Dim sTableName As String
            Dim oDT As DataTable
            Dim oItem As CLS_DatabaseConnectionInfo = Nothing
            Dim sCnnString As String
            Dim osbSQL As StringBuilder

            Try
                With New CLS_MAESTRA
                    ' The CLS_MAESTRA instance gets this object's connection string before
                    ' GetHeaderTableName is called, and the query below uses the same string.
                    .ConnectionString = ConnectionString
                    sTableName = .GetHeaderTableName(BookName)
                    sCnnString = ConnectionString

                    If sTableName IsNot Nothing AndAlso (sTableName.Trim <> String.Empty) Then
                        osbSQL = New StringBuilder
                        osbSQL.AppendLine(String.Format("SELECT * FROM {0} WHERE ", sTableName))
                        ' Both names are passed through Funciones.sqlEscape and wrapped in single
                        ' quotes. For example, ProgramName "Sales" and SectionName "Main" give a
                        ' WHERE clause with the ProgramName equal to 'Sales', the
                        ' ProgramSectionName equal to 'Main', and Id<>0, joined by AND.
                        osbSQL.AppendLine(String.Format("({0}='{1}') AND ", CLS_DatabaseConnectionInfo.FieldName.ProgramName, Funciones.sqlEscape(ProgramName)))
                        ' The Id<>0 condition leaves out rows whose Id is zero, the same filter
                        ' FindBy always adds.
                        osbSQL.AppendLine(String.Format("({0}='{1}') AND ({2}<>0) ", CLS_DatabaseConnectionInfo.FieldName.ProgramSectionName, Funciones.sqlEscape(SectionName), CLS_DatabaseConnectionInfo.FieldName.Id))

                        oDT = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(osbSQL.ToString, sCnnString)

                        ' Only the first matching row is returned. Further matches are ignored,
                        ' and no match leaves the result Nothing.
                        If oDT IsNot Nothing AndAlso oDT.Rows.Count > 0 Then
                            Dim oRow As DataRow = oDT.Rows(0)

                            oItem = GetEntityObject(oRow)
                        End If
                    End If
                End With
            Catch ex As Exception
                Console.WriteLine(String.Format("DatabaseConnection.GetEntityObject(): {0}", ex.Message))
                Throw ex

            End Try

            Return oItem

        End Function

        ''' <summary>
        ''' Maps one row into a new CLS_DatabaseConnectionInfo. Every read method in this class
        ''' relies on it, so column-mapping changes belong here.
        ''' </summary>
        Public Shared Function GetEntityObject(Row As DataRow) As CLS_DatabaseConnectionInfo
            Dim oInst As New CLS_DatabaseConnectionInfo
            Dim oItem As CLS_DatabaseConnectionInfo

            Try
                If Row IsNot Nothing Then
                    With oInst
                        ' Id and DatabaseType are assigned only when their columns are not DBNull,
                        ' so a null column keeps the value set by the CLS_DatabaseConnectionInfo
                        ' constructor.
                        If Not IsDBNull(Row(CLS_DatabaseConnectionInfo.FieldName.Id)) Then
                            .Id = Row(CLS_DatabaseConnectionInfo.FieldName.Id)
                        End If

                        ' Text columns are converted with ToString and trimmed. A DBNull value
                        ' becomes an empty string instead of failing, and surrounding spaces are
                        ' removed.
                        .Database = Row(CLS_DatabaseConnectionInfo.FieldName.Database).ToString.Trim
                        If Not IsDBNull(Row(CLS_DatabaseConnectionInfo.FieldName.DatabaseType)) Then
                            .DatabaseType = Row(CLS_DatabaseConnectionInfo.FieldName.DatabaseType)
                        End If
                        .Password = Row(CLS_DatabaseConnectionInfo.FieldName.Password).ToString.Trim
                        .ProgramName = Row(CLS_DatabaseConnectionInfo.FieldName.ProgramName).ToString.Trim
                        .ProgramSectionName = Row(CLS_DatabaseConnectionInfo.FieldName.ProgramSectionName).ToString.Trim
                        .Server = Row(CLS_DatabaseConnectionInfo.FieldName.Server).ToString.Trim
                        .UserName = Row(CLS_DatabaseConnectionInfo.FieldName.UserName).ToString.Trim

                    End With

                    oItem = oInst

                Else
                    ' A Nothing row is treated as an error, not an empty result; the Catch below
                    ' logs it and rethrows it.
                    Throw New Exception("No se puede obtener la informacion de la BD porque el Row que la contiene es inexistente")

                End If

            Catch ex As Exception
                Console.WriteLine(String.Format("DatabaseConnection.GetEntityObject(): {0}", ex.Message))
                Throw ex
            End Try

            Return oItem
        End Function

        ''' <summary>
        ''' Id is left out of the field list, and the Integer returned by Functions.InsertinBook is
        ''' passed back as is.
        ''' </summary>
        Public Shared Function Insert(ConnInfo As CLS_DatabaseConnectionInfo) As Integer
            Dim FID As Integer

            Try
                Dim oItemValues As New List(Of CLS_FieldValues)

                With ConnInfo
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.Database, .Database, FieldType.Texto))
                    ' DatabaseType is sent as FieldType.Numero and every other field as
                    ' FieldType.Texto.
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.DatabaseType, .DatabaseType, FieldType.Numero))
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.Password, .Password, FieldType.Texto))
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.ProgramName, .ProgramName, FieldType.Texto))
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.ProgramSectionName, .ProgramSectionName, FieldType.Texto))
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.Server, .Server, FieldType.Texto))
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.UserName, .UserName, FieldType.Texto))
                End With

                FID = Functions.InsertinBook(CLS_DatabaseConnection.BookName, oItemValues, Nothing)

            Catch ex As Exception
                Console.WriteLine(String.Format("DatabaseConnection.Insert: {0}", ex.Message))
                Throw ex
            End Try

            Return FID
        End Function

        ''' <summary>
        ''' Unlike the other methods, this one does not rethrow failures. Any exception is logged
        ''' and -1 is returned, so callers must check for -1.
        ''' </summary>
        Public Shared Function Update(ConnInfo As CLS_DatabaseConnectionInfo) As Long
            Dim LID As Long

            Try
                Dim oItemValues As New List(Of CLS_FieldValues)

                With ConnInfo
                    ' Id goes into the field list and is also passed to UpdateinBook as its last
                    ' argument.
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.Id, .Id, FieldType.Numero))
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.Database, .Database, FieldType.Texto))
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.DatabaseType, .DatabaseType, FieldType.Numero))
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.Password, .Password, FieldType.Texto))
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.ProgramName, .ProgramName, FieldType.Texto))
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.ProgramSectionName, .ProgramSectionName, FieldType.Texto))
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.Server, .Server, FieldType.Texto))
                    oItemValues.Add(New CLS_FieldValues(CLS_DatabaseConnectionInfo.FieldName.UserName, .UserName, FieldType.Texto))

                    LID = Functions.UpdateinBook(CLS_DatabaseConnection.BookName, oItemValues, Nothing, .Id)
                End With

            Catch ex As Exception
                Console.WriteLine(String.Format("DatabaseConnection.Update: {0}", ex.Message))
                LID = -1
            End Try

            Return LID
        End Function

        ''' <summary>
        ''' Retorna el string de conexión basada en la información de conexión de la Bd
        ''' </summary>
        ''' <param name="ConnInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetConnectionString(ConnInfo As CLS_DatabaseConnectionInfo) As String
            ' Starts empty, so any DatabaseType without a Case below returns String.Empty instead
            ' of raising an error.
            Dim sResponse As String = String.Empty
            Dim osConnInfo As CLS_DatabaseConnectionInfo
            Dim sMsg As String

            Try
                If ConnInfo IsNot Nothing Then
                    osConnInfo = ConnInfo

                    ' Only the SQL database type is handled. Its server, user name, password and
                    ' database are passed in that order to SqlHelper.BuildSQLConnectionString.
                    Select Case osConnInfo.DatabaseType
                        Case CLS_DatabaseConnectionInfo.eDatabaseType.SQL
                            sResponse = SqlHelper.BuildSQLConnectionString(osConnInfo.Server, osConnInfo.UserName, osConnInfo.Password, osConnInfo.Database)

                    End Select

                    osConnInfo = Nothing

                Else
                    ' This exception is caught by the Catch below, so the caller receives a new
                    ' exception whose message starts with "DatabaseConnection.GetConnectionString:
                    ' ".
                    Throw New Exception("No se tiene la información de conexión a la Base de datos")

                End If

            Catch ex As Exception
                sMsg = String.Format("DatabaseConnection.GetConnectionString: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try

            Return sResponse
        End Function

        ''' <summary>
        ''' Retorna una coleccion de CLS_DatabasecConnectionInfo que contiene todos los registros de DatabaseConnection que coinciden con los valores informados en ConnString
        ''' </summary>
        ''' <param name="ConnString"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function FindBy(ConnString As CLS_DatabaseConnectionInfo) As List(Of CLS_DatabaseConnectionInfo)
            Dim sLib As String
            Dim oResult As List(Of CLS_DatabaseConnectionInfo) = Nothing, oList As List(Of CLS_DatabaseConnectionInfo)
            Dim oDT As DataTable
            Dim sbSQL As StringBuilder, oItem As CLS_DatabaseConnectionInfo
            Dim sMsg As String
            Dim sSQL As String

            Try
                ' A Nothing filter is rejected. Like a missing table name, it reaches the caller
                ' through the Catch as a new exception whose message starts with
                ' "CLS_DatabaseConnection.FindBy(): ".
                If ConnString IsNot Nothing Then
                    sLib = Functions.GetHeaderTableName(CLS_DatabaseConnection.BookName)

                    If Not String.IsNullOrEmpty(sLib) Then
                        ' A newly built CLS_DatabaseConnectionInfo supplies the default value of
                        ' each field. Only the fields of ConnString that differ from those
                        ' defaults become conditions, which makes the filter a query by example.
                        oItem = New CLS_DatabaseConnectionInfo
                        sbSQL = New StringBuilder

                        With ConnString
                            ' String fields are compared trimmed and upper-cased, so a value that
                            ' differs from the default only by case or surrounding spaces adds no
                            ' condition. When it does differ, the untrimmed value is escaped and
                            ' matched.
                            If .Database.Trim.ToUpper <> oItem.Database.Trim.ToUpper Then
                                ' AND is added only when an earlier condition has already been
                                ' written, so the clause never starts with AND.
                                If sbSQL.ToString.Trim <> String.Empty Then
                                    sbSQL.Append(" AND ")
                                End If

                                sbSQL.Append(String.Format("({0}='{1}') ", CLS_DatabaseConnectionInfo.FieldName.Database, Funciones.sqlEscape(.Database)))
                            End If

                            ' DatabaseType is compared directly and written without quotes after
                            ' sqlEscape.
                            If .DatabaseType <> oItem.DatabaseType Then
                                If sbSQL.ToString.Trim <> String.Empty Then
                                    sbSQL.Append(" AND ")
                                End If

                                sbSQL.Append(String.Format("({0}={1}) ", CLS_DatabaseConnectionInfo.FieldName.DatabaseType, Funciones.sqlEscape(.DatabaseType)))
                            End If

                            ' Id follows the same rule, so a filter whose Id equals the default Id
                            ' adds no condition on Id.
                            If .Id <> oItem.Id Then
                                If sbSQL.ToString.Trim <> String.Empty Then
                                    sbSQL.Append(" AND ")
                                End If

                                sbSQL.Append(String.Format("({0}={1}) ", CLS_DatabaseConnectionInfo.FieldName.Id, Funciones.sqlEscape(.Id)))
                            End If

                            If .Password.Trim.ToUpper <> oItem.Password.Trim.ToUpper Then
                                If sbSQL.ToString.Trim <> String.Empty Then
                                    sbSQL.Append(" AND ")
                                End If

                                sbSQL.Append(String.Format("({0}='{1}') ", CLS_DatabaseConnectionInfo.FieldName.Password, Funciones.sqlEscape(.Password)))
                            End If

                            If .ProgramName.Trim.ToUpper <> oItem.ProgramName.Trim.ToUpper Then
                                If sbSQL.ToString.Trim <> String.Empty Then
                                    sbSQL.Append(" AND ")
                                End If

                                sbSQL.Append(String.Format("({0}='{1}') ", CLS_DatabaseConnectionInfo.FieldName.ProgramName, Funciones.sqlEscape(.ProgramName)))
                            End If

                            If .ProgramSectionName.Trim.ToUpper <> oItem.ProgramSectionName.Trim.ToUpper Then
                                If sbSQL.ToString.Trim <> String.Empty Then
                                    sbSQL.Append(" AND ")
                                End If

                                sbSQL.Append(String.Format("({0}='{1}') ", CLS_DatabaseConnectionInfo.FieldName.ProgramSectionName, Funciones.sqlEscape(.ProgramSectionName)))
                            End If

                            If .Server.Trim.ToUpper <> oItem.Server.Trim.ToUpper Then
                                If sbSQL.ToString.Trim <> String.Empty Then
                                    sbSQL.Append(" AND ")
                                End If

                                sbSQL.Append(String.Format("({0}='{1}') ", CLS_DatabaseConnectionInfo.FieldName.Server, Funciones.sqlEscape(.Server)))
                            End If

                            If .UserName.Trim.ToUpper <> oItem.UserName.Trim.ToUpper Then
                                If sbSQL.ToString.Trim <> String.Empty Then
                                    sbSQL.Append(" AND ")
                                End If

                                sbSQL.Append(String.Format("({0}='{1}') ", CLS_DatabaseConnectionInfo.FieldName.UserName, Funciones.sqlEscape(.UserName)))
                            End If

                        End With

                        ' Id<>0 is always appended, so a filter with no differing fields still
                        ' produces a valid WHERE clause. For example, setting only ProgramName to
                        ' "Sales" gives the ProgramName condition, then AND, then Id<>0.
                        If sbSQL.ToString.Trim <> String.Empty Then
                            sbSQL.Append(" AND ")
                        End If

                        sbSQL.Append(String.Format(" {0}<>0 ", CLS_DatabaseConnectionInfo.FieldName.Id))

                        sSQL = String.Format("SELECT * FROM {0} WHERE {1}", sLib, sbSQL.ToString)

                        ' Runs on the global system connection string, like the Id lookup.
                        oDT = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(sSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

                        ' When no rows match, the method returns Nothing rather than an empty
                        ' list, so callers must check for Nothing.
                        If oDT IsNot Nothing AndAlso oDT.Rows.Count > 0 Then
                            oList = New List(Of CLS_DatabaseConnectionInfo)

                            For Each oRow As DataRow In oDT.Rows

                                ' Each row goes through the DataRow mapping, and the list keeps
                                ' the order in which the query returns the rows.
                                oList.Add(GetEntityObject(oRow))

                            Next

                            oResult = oList

                        End If

                    Else
                        Throw New Exception(String.Format("No se puede obtener el nombre de la tabla para el libro:{0}", BookName))

                    End If

                Else
                    Throw New Exception("No se puede ejecutar la opción porque no se tiene la información de conexión (ConnString incorrecto)")

                End If

            Catch ex As Exception
                sMsg = String.Format("CLS_DatabaseConnection.FindBy(): {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)

            End Try

            Return oResult
        End Function

    End Class

End Namespace
