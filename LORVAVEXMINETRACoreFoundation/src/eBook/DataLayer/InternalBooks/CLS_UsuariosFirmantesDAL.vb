Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Data access for the users of the signer groups (iUsuariosFirmantes book).
    ''' </summary>
    Public Class CLS_UsuariosFirmantesDAL

        ''' <summary>
        ''' Book name used to resolve the physical table and passed to the book insert and update
        ''' helpers.
        ''' </summary>
        Public Const BookName As String = "iUsuariosFirmantes"

        ''' <summary>
        ''' Set from the system configuration when one is present; otherwise it stays Nothing until
        ''' a caller assigns it, and every query and command here uses it.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            ' A missing CONFIG or an empty connection string both leave ConnectionString
            ' untouched.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        Private Function TableName() As String
            ' Resolved on each call rather than cached, so every query looks up the book's table
            ' again.
            Dim Name As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            ' Throwing here stops a query from being built with an empty table name, such as
            ' "SELECT * FROM ".
            If String.IsNullOrEmpty(Name) Then Throw New Exception(String.Format("No se encuentra la tabla del libro {0}", BookName))
            Return Name
        End Function

        Private Function Query(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
            ' Values are passed in the same order as the @p0, @p1 and later placeholders in Sql.
            Return ModBookQuery.QueryTable(Sql, ConnectionString, Values)
        End Function


        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_UsuariosFirmantesInfo
            Dim Info As New CLS_UsuariosFirmantesInfo
            With Info
                ' A null numeric column leaves the property at its default (0 for Integer) instead
                ' of failing in CInt.
                If Not IsDBNull(Row(CLS_UsuariosFirmantesInfo.FieldName.Id)) Then .Id = CInt(Row(CLS_UsuariosFirmantesInfo.FieldName.Id))
                If Not IsDBNull(Row(CLS_UsuariosFirmantesInfo.FieldName.IdUsuario)) Then .IdUsuario = CInt(Row(CLS_UsuariosFirmantesInfo.FieldName.IdUsuario))
                ' ToString on DBNull gives an empty string, so a null text column becomes "" after
                ' Trim.
                .Iniciales = Row(CLS_UsuariosFirmantesInfo.FieldName.Iniciales).ToString.Trim
                .Nombre = Row(CLS_UsuariosFirmantesInfo.FieldName.Nombre).ToString.Trim
                If Not IsDBNull(Row(CLS_UsuariosFirmantesInfo.FieldName.IdGrupo)) Then .IdGrupo = CInt(Row(CLS_UsuariosFirmantesInfo.FieldName.IdGrupo))
            End With
            Return Info
        End Function

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_UsuariosFirmantesInfo
            ' Only the first row is mapped, and Nothing is returned when no row has this id.
            Dim dt As DataTable = Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_UsuariosFirmantesInfo.FieldName.Id), Id)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(dt.Rows(0))
        End Function

        ''' <summary>
        ''' Returns the raw table of every row, without mapping them to entity objects.
        ''' </summary>
        Public Function GetEntityObject() As DataTable
            Return Query(String.Format("SELECT * FROM {0}", TableName()))
        End Function

        Public Function GetEntityObject(ByVal Code As String) As CLS_UsuariosFirmantesInfo
            ' Looks up by initials. A Nothing code is sent as an empty string so the parameter is
            ' never null. If several rows share the initials, only the first row returned is used.
            Dim dt As DataTable = Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_UsuariosFirmantesInfo.FieldName.Iniciales), If(Code, String.Empty))
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(dt.Rows(0))
        End Function

        Private Function FieldValues(ByVal Info As CLS_UsuariosFirmantesInfo) As List(Of CLS_FieldValues)
            Dim Values As New List(Of CLS_FieldValues)
            ' Id is not in the list. Insert leaves the key to the book, and Update passes Info.Id
            ' separately as the row to change.
            Values.Add(New CLS_FieldValues(CLS_UsuariosFirmantesInfo.FieldName.IdUsuario, Info.IdUsuario, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_UsuariosFirmantesInfo.FieldName.Iniciales, Info.Iniciales, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_UsuariosFirmantesInfo.FieldName.Nombre, Info.Nombre, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_UsuariosFirmantesInfo.FieldName.IdGrupo, Info.IdGrupo, ModEnums.FieldType.Numero))
            Return Values
        End Function

        Public Function Insert(ByVal Info As CLS_UsuariosFirmantesInfo) As Integer
            ' Returns whatever InsertinBook returns.
            Return Functions.InsertinBook(BookName, FieldValues(Info), Nothing, ConnectionString)
        End Function

        Public Function Update(ByVal Info As CLS_UsuariosFirmantesInfo) As Integer
            Return Functions.UpdateinBook(BookName, FieldValues(Info), Nothing, Info.Id, ConnectionString)
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            ' Runs directly against the table rather than going through the book helpers that
            ' Insert and Update use.
            Return ModBookQuery.Execute(String.Format("DELETE FROM {0} WHERE {1} = @p0", TableName(), CLS_UsuariosFirmantesInfo.FieldName.Id), ConnectionString, Id)
        End Function

        ''' <summary>The users of one group.</summary>
        Public Function GetEntityObjects(ByVal GrupoId As Integer) As DataTable
            ' Ordering by Id returns the users in key order.
            Return Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0 ORDER BY {2}", TableName(), CLS_UsuariosFirmantesInfo.FieldName.IdGrupo, CLS_UsuariosFirmantesInfo.FieldName.Id), GrupoId)
        End Function

        ''' <summary>
        ''' The member of the group with key ClaveNivel in the cycle that signs after the user with
        ''' these initials in the hierarchy: the last one added to that group; Nothing when there is none.
        ''' </summary>
        Public Function GetLastUserOfSignJerarquico(ByVal CicloId As Integer, ByVal Iniciales As String, ByVal ClaveNivel As String) As CLS_UsuariosFirmantesInfo
            ' The groups table is resolved from its own book name so the join can filter on cycle
            ' and level key.
            Dim Grupos As String = Functions.GetHeaderTableName("iGruposFirmantes", ConnectionString)
            ' Joins each user to its group and keeps groups with the given cycle and key. It drops
            ' users with the given initials and sorts by user Id descending, so row 0 has the
            ' highest Id. For example, if users 4, 7 and 9 are in the matching group and 9 has the
            ' given initials, the rows come back as 7, 4, and 7 is returned.
            Dim Sql As String = String.Format("SELECT u.* FROM {0} u INNER JOIN {1} g ON g.{2} = u.{3} WHERE g.{4} = @p0 AND g.{5} = @p1 AND u.{6} <> @p2 ORDER BY u.{7} DESC",
                                              TableName(), Grupos, CLS_GruposFirmantesInfo.FieldName.Id, CLS_UsuariosFirmantesInfo.FieldName.IdGrupo, CLS_GruposFirmantesInfo.FieldName.CicloId, CLS_GruposFirmantesInfo.FieldName.Clave, CLS_UsuariosFirmantesInfo.FieldName.Iniciales, CLS_UsuariosFirmantesInfo.FieldName.Id)
            ' A Nothing key or Nothing initials become empty strings. The values fill @p0 with the
            ' cycle, @p1 with the key and @p2 with the initials.
            Dim dt As DataTable = Query(Sql, CicloId, If(ClaveNivel, String.Empty), If(Iniciales, String.Empty))
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(dt.Rows(0))
        End Function

    End Class
End Namespace
