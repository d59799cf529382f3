Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' The questions (filters) of the analytic dashboards: rows of the detail table of the
    ''' dashboards' book, each tied to its dashboard by ID_CONF.
    ''' </summary>
    Public Class CLS_DashboardQuestionDAL

        ''' <summary>
        ''' This is Nothing until the global configuration supplies it or a caller sets it; no
        ''' constructor takes a connection string.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Uses the detail table of the dashboards' book rather than a table of its own, and throws
        ''' if that book has none.
        ''' </summary>
        Private Function TableName() As String
            Dim Name As String = Functions.GetDetailTableName(CLS_DashboardDAL.BookName, ConnectionString)
            If String.IsNullOrEmpty(Name) Then Throw New Exception(String.Format("No se encuentra la tabla de detalle del libro {0}", CLS_DashboardDAL.BookName))
            ' The book's name, "Tablero Analítico", has a space: its tables are named in brackets.
            Return "[" & Name & "]"
        End Function

        ''' <summary>
        ''' Column and property names differ: Description fills FilterPrompt, Operator fills
        ''' CompareOperator, and EnviromentVariable fills EnvironmentVariable. Text values become ""
        ''' on null and are trimmed; null numeric and flag columns keep their defaults.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_DashboardQuestionInfo
            Dim Info As New CLS_DashboardQuestionInfo
            With Info
                If Not IsDBNull(Row(CLS_DashboardQuestionInfo.FieldsNames.Id)) Then .Id = CInt(Row(CLS_DashboardQuestionInfo.FieldsNames.Id))
                .FilterName = Row(CLS_DashboardQuestionInfo.FieldsNames.FilterNAme).ToString.Trim
                .FilterPrompt = Row(CLS_DashboardQuestionInfo.FieldsNames.Description).ToString.Trim
                .FieldType = Row(CLS_DashboardQuestionInfo.FieldsNames.FieldType).ToString.Trim
                .FieldTable = Row(CLS_DashboardQuestionInfo.FieldsNames.FieldTable).ToString.Trim
                .FieldName = Row(CLS_DashboardQuestionInfo.FieldsNames.FieldName).ToString.Trim
                .CompareOperator = Row(CLS_DashboardQuestionInfo.FieldsNames.Operator).ToString.Trim
                .DefaultValue = Row(CLS_DashboardQuestionInfo.FieldsNames.DefaultValue).ToString.Trim
                If Not IsDBNull(Row(CLS_DashboardQuestionInfo.FieldsNames.ReportId)) Then .ReportId = CInt(Row(CLS_DashboardQuestionInfo.FieldsNames.ReportId))
                If Not IsDBNull(Row(CLS_DashboardQuestionInfo.FieldsNames.HelpId)) Then .HelpId = CInt(Row(CLS_DashboardQuestionInfo.FieldsNames.HelpId))
                If Not IsDBNull(Row(CLS_DashboardQuestionInfo.FieldsNames.EnviromentVariable)) Then .EnvironmentVariable = CInt(Row(CLS_DashboardQuestionInfo.FieldsNames.EnviromentVariable))
                If Not IsDBNull(Row(CLS_DashboardQuestionInfo.FieldsNames.Obligatorio)) Then .Obligatorio = CBool(Row(CLS_DashboardQuestionInfo.FieldsNames.Obligatorio))
                If Not IsDBNull(Row(CLS_DashboardQuestionInfo.FieldsNames.SoloLectura)) Then .SoloLectura = CBool(Row(CLS_DashboardQuestionInfo.FieldsNames.SoloLectura))
                .FiltroPadre = Row(CLS_DashboardQuestionInfo.FieldsNames.FiltroPadre).ToString.Trim
                If Not IsDBNull(Row(CLS_DashboardQuestionInfo.FieldsNames.AyudaMultiple)) Then .AyudaMultiple = CBool(Row(CLS_DashboardQuestionInfo.FieldsNames.AyudaMultiple))
            End With
            Return Info
        End Function

        ''' <summary>The questions of one dashboard (ReportId), or all of them when it is 0.</summary>
        Public Function FindBy(ByVal Question As CLS_DashboardQuestionInfo) As List(Of CLS_DashboardQuestionInfo)
            Dim dt As DataTable
            ' A ReportId of 0, a negative id or a Nothing question all return every question of
            ' every dashboard.
            If Question IsNot Nothing AndAlso Question.ReportId > 0 Then
                dt = ModBookQuery.QueryTable(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_DashboardQuestionInfo.FieldsNames.ReportId), ConnectionString, Question.ReportId)
            Else
                ' No values follow the SQL here, since it has no placeholder.
                dt = ModBookQuery.QueryTable(String.Format("SELECT * FROM {0}", TableName()), ConnectionString)
            End If
            Dim Result As New List(Of CLS_DashboardQuestionInfo)
            ' When nothing matches, the list comes back empty.
            For Each Row As DataRow In dt.Rows
                Result.Add(GetEntityObject(Row))
            Next
            Return Result
        End Function

        Public Function Insert(ByVal Question As CLS_DashboardQuestionInfo) As Integer
            With Question
                ' The fourteen column placeholders {1} to {14} pair by position with the values
                ' @p0 to @p13. FilterNAme receives @p0, which is FilterName, and AyudaMultiple
                ' receives @p13. A new column must go into both lists at the same place. Id is not
                ' inserted.
                Dim Sql As String = String.Format("INSERT INTO {0} ({1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11},{12},{13},{14}) VALUES (@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9,@p10,@p11,@p12,@p13)",
                                                  TableName(), CLS_DashboardQuestionInfo.FieldsNames.FilterNAme, CLS_DashboardQuestionInfo.FieldsNames.Description,
                                                  CLS_DashboardQuestionInfo.FieldsNames.FieldType, CLS_DashboardQuestionInfo.FieldsNames.FieldTable, CLS_DashboardQuestionInfo.FieldsNames.FieldName,
                                                  CLS_DashboardQuestionInfo.FieldsNames.Operator, CLS_DashboardQuestionInfo.FieldsNames.DefaultValue, CLS_DashboardQuestionInfo.FieldsNames.ReportId,
                                                  CLS_DashboardQuestionInfo.FieldsNames.HelpId, CLS_DashboardQuestionInfo.FieldsNames.EnviromentVariable, CLS_DashboardQuestionInfo.FieldsNames.Obligatorio,
                                                  CLS_DashboardQuestionInfo.FieldsNames.SoloLectura, CLS_DashboardQuestionInfo.FieldsNames.FiltroPadre, CLS_DashboardQuestionInfo.FieldsNames.AyudaMultiple)
                ' Values are passed in the column order above; moving one shifts every later value
                ' into the wrong column.
                Return ModBookQuery.Execute(Sql, ConnectionString, .FilterName, .FilterPrompt, .FieldType, .FieldTable, .FieldName, .CompareOperator, .DefaultValue, .ReportId,
                                            .HelpId, .EnvironmentVariable, .Obligatorio, .SoloLectura, .FiltroPadre, .AyudaMultiple)
            End With
        End Function

        ''' <summary>
        ''' Removes one question by its own Id, not by dashboard.
        ''' </summary>
        Public Function Delete(ByVal QuestionId As Integer) As Integer
            Return ModBookQuery.Execute(String.Format("DELETE FROM {0} WHERE {1} = @p0", TableName(), CLS_DashboardQuestionInfo.FieldsNames.Id), ConnectionString, QuestionId)
        End Function

        ''' <summary>Removes every question of the dashboard, before its current ones are stored again.</summary>
        Public Function ClearQuestions(ByVal Dashboard As CLS_DashboardInfo) As Integer
            ' Dashboard must not be Nothing, because its Id is read. Every row whose ReportId
            ' equals it is deleted; for example, Id 4 clears all questions of dashboard 4. Calling
            ' Insert for each current question afterwards rebuilds the set.
            Return ModBookQuery.Execute(String.Format("DELETE FROM {0} WHERE {1} = @p0", TableName(), CLS_DashboardQuestionInfo.FieldsNames.ReportId), ConnectionString, Dashboard.Id)
        End Function
    End Class
End Namespace
