' Reads and writes the policy-configuration records kept in the "dbCONF_CAPTURAS" book, turning
' each result row into a CLS_PolicyConfigInfo. Each query first resolves the book to a physical
' header table through Functions.GetHeaderTableName, then runs SQL text through
' DataAccess.SqlHelper on the ConnectionString taken from CONFIG at construction. All read paths
' funnel rows through GetConfigFromDatarow, while Insert and Update hand a list of typed field
' values to the book helpers instead of writing SQL. GetGroupHelpDocuments relies on
' GetIdCapturaField and GetGroupField to locate the key columns before it builds its query. Read
' errors are logged to the console and rethrown as a new Exception that carries only the original
' message text.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL
Namespace eBook.DataLayer.InternalBooks

Public Class CLS_PolicyDAL

    ''' <summary>
    ''' Book key used by every method here except GetGroupHelpDocuments, which resolves its table
    ''' from the configuration's own BookId instead.
    ''' </summary>
    Public Const BookName As String = "dbCONF_CAPTURAS"
    ''' <summary>
    ''' Left as Nothing when CONFIG is absent or has an empty system connection string, so callers
    ''' may need to set it before any query runs.
    ''' </summary>
    Public Property ConnectionString As String
    ''' <summary>
    '''  Coroutine for build empty and relative instrumentation
    ''' </summary>
    Sub New()
        ' evalue if global instrumentation is instanced and the connexionstring is not empty
        If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
            ' Copies the value once; later changes to CONFIG.SystemConnectionString do not reach
            ' an already built instance.
            Me.ConnectionString = CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Obtener todas las configuraciones 
    ''' </summary>
    Public Function GetAllConfigurations() As List(Of eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo)
        Try
            ' The book name is mapped to its header table on every call, and an empty mapping is
            ' turned into an explicit error instead of running malformed SQL.
            Dim tableName As String = Functions.GetHeaderTableName(BookName, Me.ConnectionString)
            If String.IsNullOrEmpty(tableName) Then
                Throw New Exception(String.Format("No se encuentra la tabla del libro {0}", BookName))
            End If

            ' Rows come back with the highest FOLIO first, and the list keeps that order.
            Dim sql As String = String.Format("Select * from {0} order by FOLIO desc", tableName)
            Dim table As DataTable = DataAccess.SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
            Dim _ListConfigs As New List(Of eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo)

            ' A missing or empty table yields an empty list rather than Nothing.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                For Each row As DataRow In table.Rows
                    _ListConfigs.Add(Me.GetConfigFromDatarow(row))
                Next
            End If
            Return _ListConfigs

        Catch ex As Exception
            Dim message = $"Ocurrio un error al obtenener las configuraciones {ex.Message}"
            Console.WriteLine(message)
            ' The catch also receives the "not found" error thrown above, so that message reaches
            ' the caller with this prefix added.
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Get  the info of a configuration by id
    ''' </summary>
    ''' <param name="ConfigId"></param>
    Public Function GetPolicyInfo(ByVal ConfigId As Integer) As eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo
        Try
            Dim cnx As String = Me.ConnectionString
            Dim tableName As String = Functions.GetHeaderTableName(BookName, cnx)
            ' ConfigId is an Integer, so it is written into the WHERE clause unquoted.
            Dim sql As String = String.Format("Select * from {0} where {1} = {2}", tableName, eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Id, ConfigId)
            Dim table As DataTable = DataAccess.SqlHelper.ExecuteDatatable(sql, cnx)
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                ' Only the first matching row is used if more than one shares the Id.
                Return GetConfigFromDatarow(table.Rows(0))
            End If
        Catch ex As Exception
            Dim message = $"Ocurrio un error al obtenener el configuración {ex.Message}"
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
        ' Reached when no row matches, so a missing configuration returns Nothing rather than
        ' raising an error.
        Return Nothing
    End Function

    ''' <summary>
    ''' get the info of a configuration by code
    ''' </summary>
    ''' <param name="Code"></param>
    Public Function GetPolicyInfo(ByVal Code As String) As eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo
        Try
            Dim tableName As String = Functions.GetHeaderTableName(BookName, Me.ConnectionString)
            ' A Nothing code becomes an empty string, and each single quote is doubled so the
            ' value stays inside the SQL string literal, e.g. O'BRIEN is sent as 'O''BRIEN'.
            Dim sql As String = String.Format("Select * from {0} where {1} = '{2}'", tableName, eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Code, If(Code, String.Empty).Replace("'", "''"))
            Dim table As DataTable = DataAccess.SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                Return GetConfigFromDatarow(table.Rows(0))
            End If
        Catch ex As Exception
            Dim message = $"Ocurrio un error al obtenener el configuración {ex.Message}"
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' get the information configuration from datarow
    ''' </summary>
    ''' <param name="row"></param>
    Private Function GetConfigFromDatarow(ByVal row As DataRow) As eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo
        ' Failures here are wrapped once by this catch and again by the calling method, so the
        ' caller sees the error prefix twice.
        Try
            If row IsNot Nothing Then
                Dim configInfo As New eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo()

                ' ActualFolio is converted explicitly to Long, while the other numeric columns
                ' below rely on implicit conversion from the row value; DBNull columns are skipped
                ' and keep the new object's defaults.
                If Not IsDBNull(row(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.ActualFolio)) Then
                    configInfo.ActualFolio = CLng(row(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.ActualFolio))
                End If

                If Not IsDBNull(row(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.BookId)) Then
                    configInfo.BookId = row(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.BookId)
                End If

                If Not IsDBNull(row(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Id)) Then
                    configInfo.Id = row(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Id)
                End If

                ' Code and Name are read through ToString without a DBNull check; a DBNull value
                ' becomes an empty string.
                configInfo.Code = row(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Code).ToString()
                configInfo.Name = row(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Name).ToString()

                ' The text column is compared case-insensitively with the enum member name, so
                ' "ACTIVO" or "activo" both match; any other value leaves Status at the default of
                ' a new CLS_PolicyConfigInfo.
                If String.Compare(row(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Status), eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.eStatus.Activo.ToString(), True) = 0 Then
                    configInfo.Status = eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.eStatus.Activo
                End If

                If Not IsDBNull(row(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.TemplateId)) Then
                    configInfo.TemplateId = row(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.TemplateId)
                End If

                If Not IsDBNull(row(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.AccountingSystemId)) Then
                    configInfo.AccountingSystemId = row(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.AccountingSystemId)
                End If

                Return configInfo
            Else
                ' A null row is reported as an error rather than returning Nothing, and the catch
                ' below rewraps it.
                Throw New Exception("No se ha proporcionado información para generar la configuración de la póliza")
            End If
        Catch ex As Exception
            Dim message = $"Ocurrio un error al obtenener el configuración {ex.Message}"
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Obtener tabla con helps simples (sin secciones ni grupos)
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Try
            Dim tableName As String = Functions.GetHeaderTableName(BookName, Me.ConnectionString)
            ' Returns only the Id and Name columns, drops the two named entries by exact Name
            ' match, and sorts by Name ascending.
            Dim sql As String = String.Format("Select {0},{1} from {2} where {1} Not In ('BONOS','ARRENDAMIENTO FINANCIERO') order by {1} Asc", eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Id, eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Name, tableName)
            Dim table As DataTable = DataAccess.SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
            ' The DataTable is passed back as returned by the helper, with no null or empty check.
            Return table
        Catch ex As Exception
            Dim message = $"Ocurrio un error al obtener los documentos de ayuda {ex.Message}"
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' get the next group folio
    ''' </summary>
    ''' <param name="ConfigurationId"></param>
    Public Function GetNextGroupFolio(ConfigurationId As Integer) As Integer
        Try
            Dim tableName As String = Functions.GetHeaderTableName(BookName, Me.ConnectionString)
            ' The SQL text is assembled over several lines; the first statement takes the highest
            ' ActualFolio among rows whose IDCONFIG equals ConfigurationId.
            Dim sql As New StringBuilder("Select Max(")
            sql.AppendLine()
            sql.AppendLine(String.Format("{0}) as MajorFolio from {1} where IDCONFIG = {2}", eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.ActualFolio, tableName, ConfigurationId))
            sql.AppendLine(String.Format("Select count({1}) as GroupFolio from {0} where {1} = {2} group by {1}", tableName, eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.ActualFolio, ConfigurationId))
            sql.AppendLine("order by GroupFolio Desc")

            ' The scalar result is converted implicitly to Integer, so a DBNull result, for
            ' example when no rows match, throws and is rewrapped by the catch below.
            Return DataAccess.SqlHelper.ExecuteScalar(sql.ToString, Me.ConnectionString)

        Catch ex As Exception
            Dim message = $"Ocurrio un error al obtenener las configuraciones {ex.Message}"
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Insertar la carga del documento de contabilidad con sus valores de definicion en el libro
    ''' </summary>
    ''' <param name="PolicyConfigInfo"></param>
    Public Function Insert(PolicyConfigInfo As CLS_PolicyConfigInfo) As Integer
        ' Field values are tagged with a FieldType that the book helper uses to format each value;
        ' Code is the only one marked Clave.
        Dim valuesFolder As New List(Of CLS_FieldValues)
        With PolicyConfigInfo
            ' Id is not sent on insert, so the identifier comes from the book insertion helper,
            ' whose Integer result is returned.
            valuesFolder.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.ActualFolio, .ActualFolio, FieldType.Texto))
            valuesFolder.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.BookId, .BookId, FieldType.Texto))
            valuesFolder.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Code, .Code, FieldType.Clave))
            valuesFolder.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Name, .Name, FieldType.Texto))
            ' Status is passed as the enum value itself, not the "Activo" text that
            ' GetConfigFromDatarow matches against when reading.
            valuesFolder.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Status, .Status, FieldType.Texto))
            valuesFolder.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.TemplateId, .TemplateId, FieldType.Texto))
            valuesFolder.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.AccountingSystemId, .AccountingSystemId, FieldType.Numero))
        End With

        ' No Try block here, so errors from the book helper reach the caller unwrapped.
        Return Functions.InsertinBook(BookName, valuesFolder, Nothing)
    End Function

    ''' <summary>
    ''' Actualizar la carga del documento de contabilidad con sus valores de definicion en el libro
    ''' </summary>
    ''' <param name="PolicyConfigInfo">Objecto con la informacion a actualizar</param>
    Public Function Update(PolicyConfigInfo As CLS_PolicyConfigInfo) As Long
        Dim values As New List(Of CLS_FieldValues)
        With PolicyConfigInfo
            values.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.ActualFolio, .ActualFolio, FieldType.Texto))
            values.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.BookId, .BookId, FieldType.Texto))
            values.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Code, .Code, FieldType.Clave))
            values.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Name, .Name, FieldType.Texto))
            values.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Status, .Status, FieldType.Texto))
            values.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.TemplateId, .TemplateId, FieldType.Texto))
            ' Unlike Insert, Update also sends Id among the field values.
            values.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.Id, .Id, FieldType.Numero))
            values.Add(New CLS_FieldValues(eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo.FieldName.AccountingSystemId, .AccountingSystemId, FieldType.Numero))
        End With

        ' The record to update is addressed by the absolute value of Id, so an Id of -7 updates
        ' record 7.
        Return Functions.UpdateinBook(BookName, values, Nothing, Math.Abs(PolicyConfigInfo.Id))
    End Function

    ''' <summary>
    ''' Builds a help query over the configuration's own book: the group column plus up to three
    ''' header help columns, filtered by the capture-id column equal to the configuration Id.
    ''' </summary>
    Public Function GetGroupHelpDocuments(ByVal PolicyConfigInfo As CLS_PolicyConfigInfo, ByVal PolicyFieldList As List(Of CLS_PolicyFieldConfigInfo)) As DataTable
        Try
            ' A null or empty field list makes both lookups return Nothing, so the first check
            ' throws before the loop below runs.
            Dim IdCapturaField As CLS_PolicyFieldConfigInfo = GetIdCapturaField(PolicyFieldList)
            If IdCapturaField Is Nothing Then
                Throw New Exception("No se encontro la definicion del campo IdCaptura")
            End If
            Dim IdCapturaFieldName = IdCapturaField.FieldName
            Dim GroupFieldDef As CLS_PolicyFieldConfigInfo = GetGroupField(PolicyFieldList)
            If GroupFieldDef Is Nothing Then
                Throw New Exception("No se encontro la definicion del campo Grupo")
            End If
            Dim GroupFieldName = GroupFieldDef.FieldName

            Dim HelpField As String = String.Empty
            Dim HelpField2 As String = String.Empty
            Dim HelpField3 As String = String.Empty

            'Tomar hasta tres campos help del encabezado
            Dim counter As Integer = 0
            If PolicyFieldList IsNot Nothing AndAlso PolicyFieldList.Count > 0 Then
                For Each Fld As CLS_PolicyFieldConfigInfo In PolicyFieldList
                    ' Header fields are matched case-insensitively on SectionType and exclude the
                    ' capture-id and group fields; e.g. header fields [IdCaptura, Grupo, A, B, C,
                    ' D] give HelpField=A, HelpField2=B, HelpField3=C, and D is ignored.
                    If String.Compare(Fld.SectionType, "HEADER", True) = 0 AndAlso Not Fld.IsIdCaptura AndAlso Not Fld.IsGroup Then
                        If counter = 0 Then
                            HelpField = Fld.FieldName
                        End If
                        If counter = 1 Then
                            HelpField2 = Fld.FieldName
                        End If
                        If counter = 2 Then
                            HelpField3 = Fld.FieldName
                        End If
                        ' The counter keeps rising after the third match, but only counts 0 to 2
                        ' assign a help field.
                        counter = counter + 1
                    End If
                Next
            End If

            ' The table comes from PolicyConfigInfo.BookId, not from BookName, so the
            ' configuration must carry a valid book id.
            Dim tableName As String = Functions.GetHeaderTableName(PolicyConfigInfo.BookId, Me.ConnectionString)
            Dim sql As New StringBuilder
            sql.Append(String.Format("Select F.{0}", GroupFieldName))
            ' IIf returns an Object, and Append writes its string form; an empty help field adds
            ' nothing, so the column list shrinks with it.
            sql.Append(IIf(Not String.IsNullOrEmpty(HelpField), String.Format(",F.{0}", HelpField), String.Empty))
            sql.Append(IIf(Not String.IsNullOrEmpty(HelpField2), String.Format(",F.{0}", HelpField2), String.Empty))
            sql.Append(IIf(Not String.IsNullOrEmpty(HelpField3), String.Format(",F.{0}", HelpField3), String.Empty))
            ' PolicyConfigInfo.Id is written into the filter unquoted, as in the Id overload of
            ' GetPolicyInfo.
            sql.Append(String.Format(" from {0} F where F.{1} = {2}", tableName, IdCapturaFieldName, PolicyConfigInfo.Id))
            sql.Append(String.Format(" Union Select C.{0}", GroupFieldName))
            sql.Append(IIf(Not String.IsNullOrEmpty(HelpField), String.Format(",F.{0}", HelpField), String.Empty))
            sql.Append(IIf(Not String.IsNullOrEmpty(HelpField2), String.Format(",F.{0}", HelpField2), String.Empty))
            sql.Append(IIf(Not String.IsNullOrEmpty(HelpField3), String.Format(",F.{0}", HelpField3), String.Empty))

            Return DataAccess.SqlHelper.ExecuteDatatable(sql.ToString(), Me.ConnectionString)

        Catch ex As Exception
            Dim message = $"Ocurrio un error al obtener los documentos de ayuda con grupo {ex.Message}"
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first field flagged IsIdCaptura in list order, or Nothing for a null or empty
    ''' list or when no field carries the flag.
    ''' </summary>
    Public Function GetIdCapturaField(ByVal PolicyFieldList As List(Of CLS_PolicyFieldConfigInfo)) As CLS_PolicyFieldConfigInfo
        Dim IdCapturaField As CLS_PolicyFieldConfigInfo = Nothing
        If PolicyFieldList IsNot Nothing AndAlso PolicyFieldList.Count > 0 Then
            For Each FldDef As CLS_PolicyFieldConfigInfo In PolicyFieldList
                If FldDef.IsIdCaptura Then
                    IdCapturaField = FldDef
                    Exit For
                End If
            Next
        End If
        Return IdCapturaField
    End Function

    ''' <summary>
    ''' Returns the first field flagged IsGroup in list order, or Nothing for a null or empty list
    ''' or when no field carries the flag; later flagged fields are ignored.
    ''' </summary>
    Public Function GetGroupField(ByVal PolicyFieldList As List(Of CLS_PolicyFieldConfigInfo)) As CLS_PolicyFieldConfigInfo
        Dim GroupField As CLS_PolicyFieldConfigInfo = Nothing
        If PolicyFieldList IsNot Nothing AndAlso PolicyFieldList.Count > 0 Then
            For Each FldDef As CLS_PolicyFieldConfigInfo In PolicyFieldList
                If FldDef.IsGroup Then
                    GroupField = FldDef
                    Exit For
                End If
            Next
        End If
        Return GroupField
    End Function

End Class

End Namespace
