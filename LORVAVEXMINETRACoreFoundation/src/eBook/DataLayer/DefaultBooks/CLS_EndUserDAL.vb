Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.EVRERA

Namespace eBOOK.DataLayer.DefaultBooks

    ''' <summary>
    ''' Contacts (users) of the "eEndUser" book, tied to their client through ClientKeyField. It reads
    ''' and writes the same Contacto_/Direccion_ columns as CLS_EndUserEmployeeDAL; values go to the
    ''' statements as parameters.
    ''' </summary>
    Public Class CLS_EndUserDAL
        ''' <summary>
        ''' Logical book name. Reads resolve it to a physical table through HeaderTable, while
        ''' Insert and Update hand it straight to Functions.InsertinBook and Functions.UpdateinBook.
        ''' </summary>
        Public Const BookName As String = "eEndUser"

        ''' <summary>
        ''' Every query and write in this class runs on this connection string.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            ' The system connection string is copied only when the global configuration exists and
            ' its string is not empty. Otherwise the property stays Nothing, and the caller must
            ' set it before any other call.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>Column that holds the key of the contact's client.</summary>
        Protected Overridable ReadOnly Property ClientKeyField As String
            Get
                ' Overridable, and used by GetContactInfo(Row), FieldValues, FindBy and
                ' GetContactInfoByClaveCliente. An override therefore changes the client column
                ' for reads, writes and filters all at once.
                Return "ClaveCliente"
            End Get
        End Property

        ''' <summary>
        ''' Asks CLS_MAESTRA, on this instance's connection, for the physical table behind a logical
        ''' book name. An empty or null answer becomes an exception, so no SQL is ever built with an
        ''' empty table name.
        ''' </summary>
        Private Function HeaderTable(ByVal Book As String) As String
            Dim cls_head As New CLS_MAESTRA
            cls_head.ConnectionString = Me.ConnectionString
            Dim Name As String = cls_head.GetHeaderTableName(Book)
            If String.IsNullOrEmpty(Name) Then Throw New Exception(String.Format("Table '{0}' was not found on database.", Book))
            Return Name
        End Function

        ''' <summary>
        ''' Same lookup, but by numeric book id; the error message reports the id.
        ''' </summary>
        Private Function HeaderTable(ByVal BookId As Integer) As String
            Dim cls_head As New CLS_MAESTRA
            cls_head.ConnectionString = Me.ConnectionString
            Dim Name As String = cls_head.GetHeaderTableName(BookId)
            If String.IsNullOrEmpty(Name) Then Throw New Exception(String.Format("Table '{0}' was not found on database.", BookId))
            Return Name
        End Function

        ''' <summary>First contact of the table that matches the condition, or Nothing.</summary>
        Private Function FirstContact(ByVal Table As String, ByVal Condition As String, ByVal ParamArray Values() As Object) As CLS_ContactUserInfo
            Try
                ' The table name and condition are formatted into the SQL text, while Values go in
                ' as parameters @p0, @p1 and so on, in the order given. Only the first row is
                ' converted; any further matches are ignored.
                Dim dt As DataTable = ModBookQuery.QueryTable(String.Format("Select * From {0} Where {1}", Table, Condition), Me.ConnectionString, Values)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then Return GetContactInfo(dt.Rows(0))
                Return Nothing
            Catch ex As Exception
                ' Any failure, including one raised by GetContactInfo(Row), is rethrown as a plain
                ' Exception that keeps only the message text.
                Dim Msg As String = String.Format("Error while trying to obtain the contact information. Msg: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        Public Function GetContactInfo(Row As DataRow) As CLS_ContactUserInfo
            Try
                ' A missing row is an error here, not a Nothing result; the message then gets
                ' wrapped again by the Catch below.
                If Row Is Nothing Then
                    Throw New Exception("Row can not be nothing.")
                End If

                Dim ContactInfo As New CLS_ContactUserInfo()
                With ContactInfo
                    ' Text columns go through ToString.Trim, so DBNull becomes an empty string and
                    ' surrounding spaces are dropped. Numeric columns are guarded with IsDBNull,
                    ' so DBNull leaves the property at the value a new instance starts with.
                    .City = Row.Item("Direccion_Ciudad").ToString().Trim
                    If Not IsDBNull(Row(ClientKeyField)) Then .ClientId = CInt(Row(ClientKeyField))
                    .District = Row.Item("Direccion_Colonia").ToString().Trim
                    .Email = Row.Item("Contacto_Email").ToString.Trim
                    If Not IsDBNull(Row("Contacto_Ext")) Then
                        ' An empty string gives 0, and any other text goes through CInt. For
                        ' example, "25" gives 25, but non-numeric text such as "12a" throws and
                        ' fails the whole read.
                        .Extension = CInt(IIf(Row("Contacto_Ext") = String.Empty, 0, Row("Contacto_Ext")))
                    End If
                    .Fax = Row.Item("Contacto_Fax").ToString.Trim
                    .FaxExtension = Row.Item("Contacto_FaxExt").ToString.Trim
                    If Not IsDBNull(Row("Contacto_Id")) Then .Id = CInt(Row("Contacto_Id"))
                    ' Only a value equal to 1 sets the flag. For example, 0, 2 or DBNull leave
                    ' IsActive at the default of a new instance; IsWhoDecides on the next line
                    ' works the same way.
                    If Not IsDBNull(Row("Contacto_Activo")) AndAlso Row("Contacto_Activo") = 1 Then .IsActive = True
                    If Not IsDBNull(Row("Contacto_JefeConsOrg")) AndAlso Row("Contacto_JefeConsOrg") = 1 Then .IsWhoDecides = True
                    .Name = Row.Item("Contacto_Nombre").ToString.Trim
                    .Password = Row.Item("Contacto_Password").ToString.Trim
                    .Position = Row.Item("Contacto_Puesto").ToString.Trim
                    .PostCode = Row.Item("Direccion_CP").ToString.Trim
                    If Not IsDBNull(Row("Direccion_Estado")) Then .StateId = CInt(Row("Direccion_Estado"))
                    .Street = Row.Item("Direccion_Calle").ToString.Trim
                    .Telephone = Row.Item("Contacto_Telefono").ToString.Trim
                    .Telephone2 = Row.Item("Contacto_Telefono2").ToString.Trim
                    .UserName = Row.Item("Contacto_Usuario").ToString.Trim
                    .DirectoryCode = Row.Item("Contacto_CodigoDirectorio").ToString.Trim
                    .Empresa = Row.Item("Contacto_Empresa").ToString.Trim
                    .Notas = Row.Item("Contacto_Notas").ToString.Trim
                    ' AdminUser is read here, but FieldValues does not write it, so Insert and
                    ' Update never change this column.
                    If Not IsDBNull(Row("Contacto_UsuarioAdmin")) Then .AdminUser = CInt(Row("Contacto_UsuarioAdmin"))
                End With
                Return ContactInfo
            Catch ex As Exception
                Dim Msg As String = String.Format("Error while trying to obtain the contact information. Msg: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        Public Function GetContactInfo(Id As Integer) As CLS_ContactUserInfo
            ' Reads from the default book by contact id. The overload below reads the same columns
            ' from any book chosen by its id.
            Return FirstContact(HeaderTable(BookName), "Contacto_Id = @p0", Id)
        End Function

        Public Function GetContactInfo(ContactId As Integer, BookId As Integer) As CLS_ContactUserInfo
            Return FirstContact(HeaderTable(BookId), "Contacto_Id = @p0", ContactId)
        End Function

        Public Function GetContactInfo(UserName As String, Password As String) As CLS_ContactUserInfo
            ' User name and password are compared as exact parameter values, and only the first
            ' matching row is returned.
            Return FirstContact(HeaderTable(BookName), "Contacto_Usuario = @p0 And Contacto_Password = @p1", UserName, Password)
        End Function

        Public Function GetContactInfo(UserName As String) As CLS_ContactUserInfo
            Return FirstContact(HeaderTable(BookName), "Contacto_Usuario = @p0", UserName)
        End Function

        Public Function GetContactInfoByClaveCliente(ClaveCliente As Integer) As CLS_ContactUserInfo
            ' The column name comes from ClientKeyField, and the key is passed as a parameter.
            Return FirstContact(HeaderTable(BookName), ClientKeyField & " = @p0", ClaveCliente)
        End Function

        Public Function GetContactsList() As List(Of CLS_ContactUserInfo)
            ' A new instance differs from the defaults in no property, so the only filter is
            ' Contacto_UsuarioAdmin = 0. When no rows match, the result is Nothing, not an empty
            ' list.
            Return FindBy(New CLS_ContactUserInfo)
        End Function

        ''' <summary>
        ''' Insert and Update share this column list, so both write the same columns. Contacto_Id
        ''' and Contacto_UsuarioAdmin are not in it, so neither is ever written. The extension is
        ''' sent as text: for example, Extension 0 writes "0".
        ''' </summary>
        Private Function FieldValues(Contact As CLS_ContactUserInfo) As List(Of CLS_FieldValues)
            Dim ContactInfo As New List(Of CLS_FieldValues)
            With Contact
                ContactInfo.Add(New CLS_FieldValues("Direccion_Ciudad", .City, ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues(ClientKeyField, .ClientId, ModEnums.FieldType.Numero))
                ContactInfo.Add(New CLS_FieldValues("Direccion_Colonia", .District, ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues("Contacto_Email", .Email, ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues("Contacto_Ext", CType(.Extension, String), ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues("Contacto_Fax", .Fax, ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues("Contacto_FaxExt", .FaxExtension, ModEnums.FieldType.Texto))
                ' The flags become "1" or "0" and are sent as Numero, matching the read side,
                ' which treats only 1 as True.
                ContactInfo.Add(New CLS_FieldValues("Contacto_Activo", CType(IIf(.IsActive, 1, 0), String), ModEnums.FieldType.Numero))
                ContactInfo.Add(New CLS_FieldValues("Contacto_JefeConsOrg", CType(IIf(.IsWhoDecides, 1, 0), String), ModEnums.FieldType.Numero))
                ContactInfo.Add(New CLS_FieldValues("Contacto_Nombre", .Name, ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues("Contacto_Password", .Password, ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues("Contacto_Puesto", .Position, ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues("Direccion_CP", .PostCode, ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues("Direccion_Estado", CType(.StateId, String), ModEnums.FieldType.Numero))
                ContactInfo.Add(New CLS_FieldValues("Direccion_Calle", .Street, ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues("Contacto_Telefono", .Telephone, ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues("Contacto_Telefono2", .Telephone2, ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues("Contacto_Usuario", .UserName, ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues("Contacto_CodigoDirectorio", .DirectoryCode, ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues("Contacto_Empresa", .Empresa, ModEnums.FieldType.Texto))
                ContactInfo.Add(New CLS_FieldValues("Contacto_Notas", .Notas, ModEnums.FieldType.Texto))
            End With
            Return ContactInfo
        End Function

        Public Function Insert(Contact As CLS_ContactUserInfo) As Integer
            Try
                If Contact Is Nothing Then
                    Throw New Exception("Contact information can not be nothing.")
                End If
                ' The explicit connection string makes the insert run on this instance's database.
                ' The return value is whatever InsertinBook returns.
                Return Functions.InsertinBook(BookName, FieldValues(Contact), Nothing, Me.ConnectionString)
            Catch ex As Exception
                Dim sErrorMsg As String = String.Format("Error while trying to insert the contact information. Msg: {0}", ex.Message)
                Console.WriteLine(sErrorMsg)
                Throw New Exception(sErrorMsg)
            End Try
        End Function

        Public Function Update(Contact As CLS_ContactUserInfo) As Integer
            Try
                ' The row to change is picked by Contact.Id. There is no Nothing check, so a
                ' Nothing contact fails inside FieldValues and reaches the caller through the
                ' wrapping Catch.
                Return Functions.UpdateinBook(BookName, FieldValues(Contact), Nothing, Contact.Id, Me.ConnectionString)
            Catch ex As Exception
                Dim sErrorMsg As String = "Error while trying to update the contact information. Msg: " & ex.Message
                Console.WriteLine(sErrorMsg)
                Throw New Exception(sErrorMsg)
            End Try
        End Function

        ''' <summary>
        ''' Contacts (administrators left out) whose columns equal every property of User that differs
        ''' from a new CLS_ContactUserInfo.
        ''' </summary>
        Public Function FindBy(User As CLS_ContactUserInfo) As List(Of CLS_ContactUserInfo)
            ' Stays Nothing when the query returns no rows, so callers must handle Nothing as well
            ' as a list.
            Dim contactList As List(Of CLS_ContactUserInfo) = Nothing
            Try
                If User Is Nothing Then
                    Throw New Exception("A user must be provided.")
                End If
                Dim Table As String = HeaderTable(BookName)

                Dim Criteria As New List(Of String)
                Dim Values As New List(Of Object)
                ' Each parameter is numbered by the current count of values, so the names and the
                ' value list stay aligned. For example, with City and Email set this builds
                ' "Direccion_Ciudad = @p0 And Contacto_Email = @p1" with values (City, Email).
                Dim Add = Sub(Column As String, Value As Object)
                              Criteria.Add(String.Format("{0} = @p{1}", Column, Values.Count))
                              Values.Add(Value)
                          End Sub
                ' Filters come only from properties that differ from a fresh instance, so a value
                ' equal to its default cannot be searched for. The Trim calls need both sides to
                ' be non-Nothing. FaxExtension, IsActive and IsWhoDecides are never used as
                ' filters.
                Dim EmptyUser As New CLS_ContactUserInfo()
                With User
                    If .City.Trim <> EmptyUser.City.Trim Then Add("Direccion_Ciudad", .City)
                    If .ClientId <> EmptyUser.ClientId Then Add(ClientKeyField, .ClientId)
                    If .District.Trim <> EmptyUser.District.Trim Then Add("Direccion_Colonia", .District)
                    If .Email.Trim <> EmptyUser.Email.Trim Then Add("Contacto_Email", .Email)
                    If .Extension <> EmptyUser.Extension Then Add("Contacto_Ext", CType(.Extension, String))
                    If .Fax.Trim <> EmptyUser.Fax.Trim Then Add("Contacto_Fax", .Fax)
                    If .Id <> EmptyUser.Id Then Add("Contacto_Id", .Id)
                    If .Name.Trim <> EmptyUser.Name.Trim Then Add("Contacto_Nombre", .Name)
                    If .Password.Trim <> EmptyUser.Password.Trim Then Add("Contacto_Password", .Password)
                    If .Position.Trim <> EmptyUser.Position.Trim Then Add("Contacto_Puesto", .Position)
                    If .PostCode.Trim <> EmptyUser.PostCode.Trim Then Add("Direccion_CP", .PostCode)
                    If .StateId <> EmptyUser.StateId Then Add("Direccion_Estado", .StateId)
                    If .Street.Trim <> EmptyUser.Street.Trim Then Add("Direccion_Calle", .Street)
                    If .Telephone.Trim <> EmptyUser.Telephone.Trim Then Add("Contacto_Telefono", .Telephone)
                    If .Telephone2.Trim <> EmptyUser.Telephone2.Trim Then Add("Contacto_Telefono2", .Telephone2)
                    ' Whether to filter on the user name is decided ignoring case and spaces, but
                    ' the untrimmed original is what gets sent. The three String.Compare checks
                    ' below ignore case but do not trim.
                    If .UserName.Trim.ToLower <> EmptyUser.UserName.Trim.ToLower Then Add("Contacto_Usuario", .UserName)
                    If String.Compare(.DirectoryCode, EmptyUser.DirectoryCode, True) <> 0 Then Add("Contacto_CodigoDirectorio", .DirectoryCode)
                    If String.Compare(.Empresa, EmptyUser.Empresa, True) <> 0 Then Add("Contacto_Empresa", .Empresa)
                    If String.Compare(.Notas, EmptyUser.Notas, True) <> 0 Then Add("Contacto_Notas", .Notas)
                End With
                ' Always added, so the Where clause is never empty. It also leaves out rows whose
                ' Contacto_UsuarioAdmin is NULL, since NULL = 0 is not true in SQL.
                Criteria.Add("Contacto_UsuarioAdmin = 0")

                Dim sSql As String = String.Format("Select * From {0} Where {1}", Table, String.Join(" And ", Criteria))
                Dim dt As DataTable = ModBookQuery.QueryTable(sSql, Me.ConnectionString, Values.ToArray)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    contactList = New List(Of CLS_ContactUserInfo)
                    For Each Row As DataRow In dt.Rows
                        ' Rows with a NULL Contacto_Id are skipped, so the list can be shorter
                        ' than the result table.
                        If Not IsDBNull(Row("Contacto_Id")) Then contactList.Add(GetContactInfo(Row))
                    Next
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("Error while trying to find the contacts list. Msg: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
            Return contactList
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Try
                ' Returns three columns of every row, ordered by user name. Unlike FindBy,
                ' administrators are not left out here.
                Return ModBookQuery.QueryTable(String.Format("Select Contacto_Id, Contacto_Usuario, Contacto_Nombre From {0} Order by Contacto_Usuario", HeaderTable(BookName)), Me.ConnectionString)
            Catch ex As Exception
                Dim sErrorMsg As String = String.Format("Error while trying to obtain the simple help. Msg: {0}", ex.Message)
                Console.WriteLine(sErrorMsg)
                Throw New Exception(sErrorMsg)
            End Try
        End Function

        Public Function GetSimpleHelpTable(DirectoryCode As String, BookId As Integer) As DataTable
            Try
                ' Same three columns from the book chosen by id, limited to one directory code
                ' passed as a parameter.
                Return ModBookQuery.QueryTable(String.Format("Select Contacto_Id, Contacto_Usuario, Contacto_Nombre From {0} Where Contacto_CodigoDirectorio = @p0 Order by Contacto_Usuario", HeaderTable(BookId)), Me.ConnectionString, DirectoryCode)
            Catch ex As Exception
                Dim sErrorMsg As String = String.Format("Error while trying to obtain the simple help. Msg: {0}", ex.Message)
                Console.WriteLine(sErrorMsg)
                Throw New Exception(sErrorMsg)
            End Try
        End Function

        ''' <summary>
        ''' Contacts whose user, name and company (Contacto_Apellidos) contain the given texts, with the
        ''' names of their state (Direccion_Estado) and country; an empty text does not filter.
        ''' </summary>
        Public Function GetReport(User As String, Name As String, Company As String) As DataTable
            Try
                Dim Table As String = HeaderTable(BookName)
                Dim sSql As New StringBuilder
                ' The state and country names come from the State and Country books through left
                ' joins, so a contact whose state or country has no match is still listed, with
                ' null names.
                sSql.AppendFormat("Select Ctacto.Contacto_Usuario, Ctacto.Contacto_Nombre, Ctacto.Contacto_Apellidos, St.[{0}] As Estado, C.[{1}] As Pais ", State.NameField, Country.NameField)
                sSql.AppendFormat("From {0} Ctacto Left Join {1} St On St.CF00ID = Ctacto.Direccion_Estado Left Join {2} C On C.rec_id = St.[{3}] ",
                                  Table, HeaderTable(State.BookName), HeaderTable(Country.BookName), State.CountryIdField)
                ' The test "@p0 = ''" lets an empty text match every row, and Like '%' + @p0 + '%'
                ' is a contains match. For example, "ana" matches "Mariana". A % or _ inside the
                ' text still acts as a Like wildcard.
                sSql.Append("Where (@p0 = '' Or Ctacto.Contacto_Usuario Like '%' + @p0 + '%') And (@p1 = '' Or Ctacto.Contacto_Nombre Like '%' + @p1 + '%') ")
                sSql.Append("And (@p2 = '' Or Ctacto.Contacto_Apellidos Like '%' + @p2 + '%') Order by Ctacto.Contacto_Nombre")
                ' If(x, String.Empty) turns a Nothing argument into an empty string, so a missing
                ' text does not filter.
                Return ModBookQuery.QueryTable(sSql.ToString, Me.ConnectionString, If(User, String.Empty), If(Name, String.Empty), If(Company, String.Empty))
            Catch ex As Exception
                Dim Msg As String = String.Format("Error while trying to find the contacts list. Msg: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

    End Class

End Namespace
