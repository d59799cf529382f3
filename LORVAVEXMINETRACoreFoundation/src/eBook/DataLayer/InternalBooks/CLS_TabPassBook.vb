Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Data access for the book of the users that have a password table (a copy of the system's
    ''' users kept by CLS_PasswordsTable.UpdateFromTabPass).
    ''' </summary>
    Public Class CLS_TabPassBook

        ''' <summary>
        ''' Book name used to resolve the table and passed to InsertinBook.
        ''' </summary>
        Public Const BookName As String = "Usuario_ConTabPwd"

        ''' <summary>
        ''' Nothing until the caller sets it, because no constructor here fills it. Every query and
        ''' insert uses it as given.
        ''' </summary>
        Public Property ConnectionString As String

        ''' <summary>
        ''' Resolved on each call; an empty name throws with the book name before any SQL runs.
        ''' </summary>
        Private Function TableName() As String
            Dim Name As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            If String.IsNullOrEmpty(Name) Then Throw New Exception(String.Format("No se encuentra la tabla del libro {0}", BookName))
            Return Name
        End Function

        ''' <summary>
        ''' Every column is read as trimmed text, Usar_Email, IdJefe and Nivel included, so a null
        ''' column becomes an empty string rather than a conversion.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_TabPassInfo
            Dim Info As New CLS_TabPassInfo
            With Info
                .TabPass_Id = Row(CLS_TabPassInfo.FieldNames.TabPass_Id).ToString.Trim
                .Login = Row(CLS_TabPassInfo.FieldNames.Login).ToString.Trim
                .Codigo = Row(CLS_TabPassInfo.FieldNames.Codigo).ToString.Trim
                .NombrePw = Row(CLS_TabPassInfo.FieldNames.NombrePw).ToString.Trim
                .InicPw = Row(CLS_TabPassInfo.FieldNames.InicPw).ToString.Trim
                .Email = Row(CLS_TabPassInfo.FieldNames.Email).ToString.Trim
                .Usar_Email = Row(CLS_TabPassInfo.FieldNames.Usar_Email).ToString.Trim
                .IdJefe = Row(CLS_TabPassInfo.FieldNames.IdJefe).ToString.Trim
                .Nivel = Row(CLS_TabPassInfo.FieldNames.Nivel).ToString.Trim
                .Puesto = Row(CLS_TabPassInfo.FieldNames.Puesto).ToString.Trim
            End With
            Return Info
        End Function

        ''' <summary>
        ''' The users whose TabPass_Id (login) equals the given one; all users when it is empty.
        ''' </summary>
        Public Function FindBy(ByVal TabPassInfo As CLS_TabPassInfo) As List(Of CLS_TabPassInfo)
            Dim dt As DataTable
            ' A Nothing argument or an empty TabPass_Id takes the unfiltered branch and returns
            ' every user.
            If TabPassInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(TabPassInfo.TabPass_Id) Then
                ' The login is bound as parameter @p0.
                dt = ModBookQuery.QueryTable(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_TabPassInfo.FieldNames.TabPass_Id), ConnectionString, TabPassInfo.TabPass_Id)
            Else
                dt = ModBookQuery.QueryTable(String.Format("SELECT * FROM {0}", TableName()), ConnectionString)
            End If
            Dim Result As New List(Of CLS_TabPassInfo)
            ' A Nothing table gives an empty list.
            If dt IsNot Nothing Then
                For Each Row As DataRow In dt.Rows
                    Result.Add(GetEntityObject(Row))
                Next
            End If
            Return Result
        End Function

        ''' <summary>
        ''' All ten fields are sent as text, including TabPass_Id, which the caller supplies.
        ''' Nothing here checks whether that id already exists.
        ''' </summary>
        Public Function Insert(ByVal TabPassInfo As CLS_TabPassInfo) As Integer
            Dim Values As New List(Of CLS_FieldValues)
            With TabPassInfo
                Values.Add(New CLS_FieldValues(CLS_TabPassInfo.FieldNames.TabPass_Id, .TabPass_Id, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues(CLS_TabPassInfo.FieldNames.Login, .Login, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues(CLS_TabPassInfo.FieldNames.Codigo, .Codigo, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues(CLS_TabPassInfo.FieldNames.NombrePw, .NombrePw, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues(CLS_TabPassInfo.FieldNames.InicPw, .InicPw, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues(CLS_TabPassInfo.FieldNames.Email, .Email, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues(CLS_TabPassInfo.FieldNames.Usar_Email, .Usar_Email, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues(CLS_TabPassInfo.FieldNames.IdJefe, .IdJefe, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues(CLS_TabPassInfo.FieldNames.Nivel, .Nivel, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues(CLS_TabPassInfo.FieldNames.Puesto, .Puesto, ModEnums.FieldType.Texto))
            End With
            Return Functions.InsertinBook(BookName, Values, Nothing, ConnectionString)
        End Function

        ''' <summary>Login and name of every user, ordered by name.</summary>
        Public Function GetSimpleHelpTable() As DataTable
            ' TabPass_Id becomes Id and NombrePw becomes Nombre; {1} is used twice, so the rows
            ' are ordered by NombrePw.
            Dim Sql As String = String.Format("SELECT {0} AS Id, {1} AS Nombre FROM {2} ORDER BY {1}", CLS_TabPassInfo.FieldNames.TabPass_Id, CLS_TabPassInfo.FieldNames.NombrePw, TableName())
            ' No parameters are bound, because the statement holds only column and table names.
            Return SqlHelper.ExecuteDatatable(Sql, ConnectionString)
        End Function
    End Class
End Namespace
