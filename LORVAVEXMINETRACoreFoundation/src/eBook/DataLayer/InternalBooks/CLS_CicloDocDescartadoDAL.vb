Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Data access for the documents discarded from their signing cycle (iCicloDocDescartado book).
    ''' </summary>
    Public Class CLS_CicloDocDescartadoDAL

        ''' <summary>
        ''' This book name is passed to the book lookups. TableName resolves the header table from
        ''' it on every call, so the class never keeps a table name.
        ''' </summary>
        Public Const BookName As String = "iCicloDocDescartado"

        ''' <summary>
        ''' This stays Nothing when the global configuration has no system connection string. It
        ''' must then be set before any query, because each method reads it at call time.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Throws when the book has no header table, so no statement below is built with an empty
        ''' table name.
        ''' </summary>
        Private Function TableName() As String
            Dim Name As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            If String.IsNullOrEmpty(Name) Then Throw New Exception(String.Format("No se encuentra la tabla del libro {0}", BookName))
            Return Name
        End Function

        Private Function Query(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
            Return ModBookQuery.QueryTable(Sql, ConnectionString, Values)
        End Function


        ''' <summary>
        ''' A null integer column leaves its property at the Integer default, 0. The row must carry
        ''' every column named here, or the lookup throws.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_CicloDocDescartadoInfo
            Dim Info As New CLS_CicloDocDescartadoInfo
            With Info
                If Not IsDBNull(Row(CLS_CicloDocDescartadoInfo.FieldName.Id)) Then .Id = CInt(Row(CLS_CicloDocDescartadoInfo.FieldName.Id))
                If Not IsDBNull(Row(CLS_CicloDocDescartadoInfo.FieldName.IdDocumento)) Then .IdDocumento = CInt(Row(CLS_CicloDocDescartadoInfo.FieldName.IdDocumento))
                If Not IsDBNull(Row(CLS_CicloDocDescartadoInfo.FieldName.BookId)) Then .BookId = CInt(Row(CLS_CicloDocDescartadoInfo.FieldName.BookId))
            End With
            Return Info
        End Function

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_CicloDocDescartadoInfo
            ' Only the first matching row is used, and no row gives Nothing.
            Dim dt As DataTable = Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_CicloDocDescartadoInfo.FieldName.Id), Id)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(dt.Rows(0))
        End Function

        Public Function GetEntityObject() As DataTable
            Return Query(String.Format("SELECT * FROM {0}", TableName()))
        End Function

        ''' <summary>
        ''' Matches the code against IdDocumento, not Id. A Nothing code is sent as an empty string,
        ''' and only the first match is returned.
        ''' </summary>
        Public Function GetEntityObject(ByVal Code As String) As CLS_CicloDocDescartadoInfo
            Dim dt As DataTable = Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_CicloDocDescartadoInfo.FieldName.IdDocumento), If(Code, String.Empty))
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(dt.Rows(0))
        End Function

        ''' <summary>
        ''' Id is left out: Insert does not set it, and Update passes it separately as the record
        ''' key.
        ''' </summary>
        Private Function FieldValues(ByVal Info As CLS_CicloDocDescartadoInfo) As List(Of CLS_FieldValues)
            Dim Values As New List(Of CLS_FieldValues)
            Values.Add(New CLS_FieldValues(CLS_CicloDocDescartadoInfo.FieldName.IdDocumento, Info.IdDocumento, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_CicloDocDescartadoInfo.FieldName.BookId, Info.BookId, ModEnums.FieldType.Numero))
            Return Values
        End Function

        Public Function Insert(ByVal Info As CLS_CicloDocDescartadoInfo) As Integer
            Return Functions.InsertinBook(BookName, FieldValues(Info), Nothing, ConnectionString)
        End Function

        Public Function Update(ByVal Info As CLS_CicloDocDescartadoInfo) As Integer
            ' Info.Id, which is not one of the field values, names the record to change. All
            ' fields are written, so any field left unset on Info overwrites the stored value with
            ' its default.
            Return Functions.UpdateinBook(BookName, FieldValues(Info), Nothing, Info.Id, ConnectionString)
        End Function

        ''' <summary>
        ''' Deletes from the header table by Id and returns whatever count ModBookQuery.Execute
        ''' reports.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Return ModBookQuery.Execute(String.Format("DELETE FROM {0} WHERE {1} = @p0", TableName(), CLS_CicloDocDescartadoInfo.FieldName.Id), ConnectionString, Id)
        End Function

    End Class
End Namespace
