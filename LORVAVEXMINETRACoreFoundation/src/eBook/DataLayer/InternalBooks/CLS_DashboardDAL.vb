Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Data access for the analytic dashboards (their XML content and questions live in this book).
    ''' </summary>
    Public Class CLS_DashboardDAL

        ''' <summary>
        ''' The name contains a space and an accent. CLS_DashboardQuestionDAL uses the same name to
        ''' find the detail table.
        ''' </summary>
        Public Const BookName As String = "Tablero Analítico"

        ''' <summary>
        ''' This is Nothing unless the global configuration supplies it or the second constructor is
        ''' used.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Throws when no header table is found, so no SQL is built with an empty name.
        ''' </summary>
        Private Function TableName() As String
            Dim Name As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            If String.IsNullOrEmpty(Name) Then Throw New Exception(String.Format("No se encuentra la tabla del libro {0}", BookName))
            ' The book's name, "Tablero Analítico", has a space: its tables are named in brackets.
            Return "[" & Name & "]"
        End Function

        Private Function Query(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
            Return ModBookQuery.QueryTable(Sql, ConnectionString, Values)
        End Function


        ''' <summary>
        ''' Text fields turn a null into "" and are trimmed. UpdateByChk goes through CBool, so a
        ''' stored 1 gives True and 0 gives False. Null numeric or bit columns keep their defaults.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_DashboardInfo
            Dim Info As New CLS_DashboardInfo
            With Info
                If Not IsDBNull(Row(CLS_DashboardInfo.FieldName.Id)) Then .Id = CInt(Row(CLS_DashboardInfo.FieldName.Id))
                .Name = Row(CLS_DashboardInfo.FieldName.Name).ToString.Trim
                .Description = Row(CLS_DashboardInfo.FieldName.Description).ToString.Trim
                .XMLContent = Row(CLS_DashboardInfo.FieldName.XMLContent).ToString.Trim
                .XMLName = Row(CLS_DashboardInfo.FieldName.XMLName).ToString.Trim
                If Not IsDBNull(Row(CLS_DashboardInfo.FieldName.UpdateByChk)) Then .UpdateByChk = CBool(Row(CLS_DashboardInfo.FieldName.UpdateByChk))
                If Not IsDBNull(Row(CLS_DashboardInfo.FieldName.DashboardType)) Then .DashboardType = CInt(Row(CLS_DashboardInfo.FieldName.DashboardType))
            End With
            Return Info
        End Function

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_DashboardInfo
            ' Uses the first matching row only and returns Nothing for an unknown Id.
            Dim dt As DataTable = Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_DashboardInfo.FieldName.Id), Id)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(dt.Rows(0))
        End Function

        ''' <summary>
        ''' Six fields, with Id excluded because it is the key passed to Update. UpdateByChk is
        ''' tagged SiNo to store a yes/no value.
        ''' </summary>
        Private Function FieldValues(ByVal Info As CLS_DashboardInfo) As List(Of CLS_FieldValues)
            Dim Values As New List(Of CLS_FieldValues)
            Values.Add(New CLS_FieldValues(CLS_DashboardInfo.FieldName.Name, Info.Name, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_DashboardInfo.FieldName.Description, Info.Description, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_DashboardInfo.FieldName.XMLContent, Info.XMLContent, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_DashboardInfo.FieldName.XMLName, Info.XMLName, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_DashboardInfo.FieldName.UpdateByChk, Info.UpdateByChk, ModEnums.FieldType.SiNo))
            Values.Add(New CLS_FieldValues(CLS_DashboardInfo.FieldName.DashboardType, Info.DashboardType, ModEnums.FieldType.Numero))
            Return Values
        End Function

        Public Function Insert(ByVal Info As CLS_DashboardInfo) As Integer
            Return Functions.InsertinBook(BookName, FieldValues(Info), Nothing, ConnectionString)
        End Function

        Public Function Update(ByVal Info As CLS_DashboardInfo) As Integer
            ' All six fields are written, so any field not set on Info is overwritten with its
            ' default.
            Return Functions.UpdateinBook(BookName, FieldValues(Info), Nothing, Info.Id, ConnectionString)
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            ' Removes only the header row. Questions in the detail table are not touched here;
            ' CLS_DashboardQuestionDAL.ClearQuestions removes those.
            Return ModBookQuery.Execute(String.Format("DELETE FROM {0} WHERE {1} = @p0", TableName(), CLS_DashboardInfo.FieldName.Id), ConnectionString, Id)
        End Function

        ''' <summary>
        ''' Skips the global configuration entirely and uses the given connection for every call.
        ''' </summary>
        Public Sub New(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        ''' <summary>The dashboards whose name equals the given one (all of them when it is empty).</summary>
        Public Function FindBy(ByVal DashboardInfo As CLS_DashboardInfo) As List(Of CLS_DashboardInfo)
            Dim dt As DataTable
            ' Exact match with no wildcard, so "Ventas" does not find "Ventas 2". A Nothing filter
            ' or an empty name gives every dashboard.
            If DashboardInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(DashboardInfo.Name) Then
                dt = Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_DashboardInfo.FieldName.Name), DashboardInfo.Name)
            Else
                dt = Query(String.Format("SELECT * FROM {0}", TableName()))
            End If
            Dim Result As New List(Of CLS_DashboardInfo)
            ' With no matching row, the list comes back empty.
            For Each Row As DataRow In dt.Rows
                Result.Add(GetEntityObject(Row))
            Next
            Return Result
        End Function

        Public Function GetId(ByVal Name As String) As Integer
            ' Scalar takes the first column of the first row, so with two dashboards sharing a
            ' name only one Id is returned. A Nothing name is sent as an empty string.
            Dim Result As Object = ModBookQuery.Scalar(String.Format("SELECT {0} FROM {1} WHERE {2} = @p0", CLS_DashboardInfo.FieldName.Id, TableName(), CLS_DashboardInfo.FieldName.Name), ConnectionString, If(Name, String.Empty))
            ' No match, or a null Id, gives 0.
            If Result Is Nothing OrElse IsDBNull(Result) Then Return 0
            Return CInt(Result)
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            ' Columns are renamed to Id, Nombre and Descripcion and sorted by name. Placeholder
            ' {1} appears twice, once in the select list and once in the ORDER BY.
            Return Query(String.Format("SELECT {0} AS Id, {1} AS Nombre, {2} AS Descripcion FROM {3} ORDER BY {1}", CLS_DashboardInfo.FieldName.Id, CLS_DashboardInfo.FieldName.Name, CLS_DashboardInfo.FieldName.Description, TableName()))
        End Function

    End Class
End Namespace
