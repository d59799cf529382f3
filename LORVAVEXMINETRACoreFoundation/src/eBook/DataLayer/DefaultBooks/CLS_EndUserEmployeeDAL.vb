Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.Contact
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.State
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.ModFunciones
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess


Namespace eBOOK.DataLayer.DefaultBooks

    Public Class CLS_EndUserEmployeeDAL
        Public Const BookName As String = "eEmployeeUser"
        ' GetReport joins the contacts with the book keyed by ClaveProveedor and reads the state
        ' and country names of the state and country books.
        Private Const BookName4HierarchyTreeByDepto As String = CLS_SupplierDAO.BookName
        Private Const BookName4Divisions As String = State.BookName
        Private Const BookName4Deptos As String = Country.BookName

#Region "Propiedades internas"

        Public Property ConnectionString As String
#End Region

#Region "Constructores"

        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub
#End Region

        ''' <summary>
        ''' Turns one row of the employee header table into a CLS_EmployeeUserInfo. Every lookup
        ''' below sends the first row of its query here, and FindBy sends each row. The row must
        ''' carry every column read here: DataRow.Item throws on a missing column name, and that
        ''' error comes out through the catch below. A DBNull in a text column becomes an empty
        ''' string, because DBNull.ToString returns String.Empty. A DBNull in a numeric column
        ''' leaves the property as the new object set it.
        ''' </summary>
        Public Function GetContactInfo(Row As DataRow) As CLS_EmployeeUserInfo
            Try

                ' This exception is caught by the method's own Catch. The caller therefore sees
                ' "Error while trying to obtain the contact information. Msg: Row can not be
                ' nothing."
                If Row Is Nothing Then
                    Throw New Exception("Row can not be nothing.")
                End If

                Dim ContactInfo As CLS_EmployeeUserInfo = New CLS_EmployeeUserInfo()

                With ContactInfo
                    .City = Row.Item("Direccion_Ciudad").ToString().Trim
                    .RFC = Row.Item("ContactoEmpleado_RFC").ToString().Trim
                    .NumEmpleado = Row.Item("ContactoEmpleado_NumeroEmpleado").ToString.Trim
                    ' CInt converts the stored value; a non-numeric value throws and is wrapped by
                    ' the Catch.
                    If Not IsDBNull(Row("ClaveProveedor")) Then .ClientId = CInt(Row("ClaveProveedor"))
                    .District = Row.Item("Direccion_Colonia").ToString().Trim
                    .Email = Row.Item("Contacto_Email").ToString.Trim
                    If Not IsDBNull(Row("Contacto_Ext")) Then
                        ' Insert and Update write Contacto_Ext as text, so an empty string is read
                        ' back as 0. For example, "" gives 0 and "123" gives 123. Any other
                        ' non-numeric text makes CInt throw.
                        .Extension = CInt(IIf(Row("Contacto_Ext") = String.Empty, 0, Row("Contacto_Ext")))
                    End If
                    .Fax = Row.Item("Contacto_Fax").ToString.Trim
                    .FaxExtension = Row.Item("Contacto_FaxExt").ToString.Trim
                    If Not IsDBNull(Row("Contacto_Id")) Then .Id = CInt(Row("Contacto_Id"))
                    ' Only a stored value equal to 1 sets the flag. Zero, DBNull or any other
                    ' number leaves IsActive as the constructor set it. The same rule holds for
                    ' IsWhoDecides on the next line.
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
                    ' Insert and Update do not send Contacto_UsuarioAdmin, so this value only
                    ' comes from the database. FindBy returns only rows where it is 0.
                    If Not IsDBNull(Row("Contacto_UsuarioAdmin")) Then
                        .AdminUser = CInt(Row("Contacto_UsuarioAdmin"))
                    End If

                End With

                Return ContactInfo

            Catch ex As Exception
                ' Every failure, including the Row check above, reaches the caller as a plain
                ' Exception. Its message carries this prefix and the inner message; the original
                ' exception object is not passed on.
                Dim Msg As String = String.Format("Error while trying to obtain the contact information. Msg: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Looks up a contact by Contacto_Id in the employee book. The header table name is
        ''' resolved through CLS_MAESTRA on every call. The Id goes into the SQL unquoted because it
        ''' is an Integer. Returns Nothing when no row matches; otherwise it maps only the first
        ''' row.
        ''' </summary>
        Public Function GetContactInfo(Id As Integer) As CLS_EmployeeUserInfo
            Dim ContactInfo As CLS_EmployeeUserInfo = Nothing
            Try
                Dim cls_head As New CLS_MAESTRA
                cls_head.ConnectionString = Me.ConnectionString
                Dim HeaderTable As String = cls_head.GetHeaderTableName(BookName)

                Dim sSql As String
                sSql = String.Format("Select * From {0} Where {1} = {2}", HeaderTable, "Contacto_Id", Id)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSql, Me.ConnectionString)

                If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                    ContactInfo = GetContactInfo(dt.Rows(0))
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("Error while trying to obtain the contact information. Msg: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
            Return ContactInfo
        End Function

        ''' <summary>
        ''' Same lookup as the Id overload, but the table comes from any book number the caller
        ''' gives. That book's header table must hold Contacto_Id and every column that
        ''' GetContactInfo(Row) reads, or the mapping throws.
        ''' </summary>
        Public Function GetContactInfo(ContactId As Integer, BookId As Integer) As CLS_EmployeeUserInfo
            Dim ContactInfo As CLS_EmployeeUserInfo = Nothing
            Try
                Dim cls_head As New CLS_MAESTRA
                cls_head.ConnectionString = Me.ConnectionString
                Dim HeaderTable As String = cls_head.GetHeaderTableName(BookId)

                Dim sSql As String
                sSql = String.Format("Select * From {0} Where {1} = {2}", HeaderTable, "Contacto_Id", ContactId)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSql, Me.ConnectionString)

                If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                    ContactInfo = GetContactInfo(dt.Rows(0))
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("Error while trying to obtain the contact information. Msg: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
            Return ContactInfo
        End Function

        ''' <summary>
        ''' Credential lookup. A row is returned only when both Contacto_Usuario and
        ''' Contacto_Password equal the given strings after sqlEscape. If nothing matches, the
        ''' result is Nothing rather than an exception. When several rows match, only the first is
        ''' mapped.
        ''' </summary>
        Public Function GetContactInfo(UserName As String, Password As String) As CLS_EmployeeUserInfo
            Dim ContactInfo As CLS_EmployeeUserInfo = Nothing
            Try
                Dim cls_head As New CLS_MAESTRA
                cls_head.ConnectionString = Me.ConnectionString
                Dim HeaderTable As String = cls_head.GetHeaderTableName(BookName)

                Dim sSql As String
                sSql = String.Format("Select * From {0} Where {1} = '{2}' And {3} = '{4}'", HeaderTable, "Contacto_Usuario", sqlEscape(UserName), "Contacto_Password", sqlEscape(Password))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSql, Me.ConnectionString)

                If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                    ContactInfo = GetContactInfo(dt.Rows(0))
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("Error while trying to obtain the contact information. Msg: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
            Return ContactInfo
        End Function

        ''' <summary>
        ''' Looks up by employee number, a text column, so the value is quoted and passed through
        ''' sqlEscape. Without an Order By, which matching row is "first" is left to the database.
        ''' </summary>
        Public Function GetContactInfoByNumEmpleado(NumEmpleado As String) As CLS_EmployeeUserInfo
            Dim ContactInfo As CLS_EmployeeUserInfo = Nothing
            Try
                Dim cls_head As New CLS_MAESTRA
                cls_head.ConnectionString = Me.ConnectionString
                Dim HeaderTable As String = cls_head.GetHeaderTableName(BookName)

                Dim sSql As String
                sSql = String.Format("Select * From {0} Where {1} = '{2}'", HeaderTable, "ContactoEmpleado_NumeroEmpleado", sqlEscape(NumEmpleado))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSql, Me.ConnectionString)

                If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                    ContactInfo = GetContactInfo(dt.Rows(0))
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("Error while trying to obtain the contact information. Msg: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
            Return ContactInfo
        End Function

        ''' <summary>
        ''' Looks up by user name alone, with no password check. The trailing space in the SQL text
        ''' has no effect on the query.
        ''' </summary>
        Public Function GetContactInfo(UserName As String) As CLS_EmployeeUserInfo
            Dim ContactInfo As CLS_EmployeeUserInfo = Nothing
            Try
                Dim cls_head As New CLS_MAESTRA
                cls_head.ConnectionString = Me.ConnectionString
                Dim HeaderTable As String = cls_head.GetHeaderTableName(BookName)

                Dim sSql As String
                sSql = String.Format("Select * From {0} Where {1} = '{2}' ", HeaderTable, "Contacto_Usuario", sqlEscape(UserName))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSql, Me.ConnectionString)

                If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                    ContactInfo = GetContactInfo(dt.Rows(0))
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("Error while trying to obtain the contact information. Msg: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
            Return ContactInfo
        End Function

        ''' <summary>
        ''' Looks up by ClaveProveedor, an unquoted integer column. Several contacts can share one
        ''' key, and only the first row returned by the database is mapped.
        ''' </summary>
        Public Function GetContactInfoByClaveSupplier(ClaveSupplier As Integer) As CLS_EmployeeUserInfo
            Dim ContactInfo As CLS_EmployeeUserInfo = Nothing
            Try
                Dim cls_head As New CLS_MAESTRA
                cls_head.ConnectionString = Me.ConnectionString
                Dim HeaderTable As String = cls_head.GetHeaderTableName(BookName)

                Dim sSql As String
                sSql = String.Format("Select * From {0} Where {1} = {2}", HeaderTable, "ClaveProveedor", ClaveSupplier)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSql, Me.ConnectionString)

                If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                    ContactInfo = GetContactInfo(dt.Rows(0))
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("Error while trying to obtain the contact information. Msg: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
            Return ContactInfo
        End Function

        ''' <summary>
        ''' A freshly built CLS_EmployeeUserInfo equals FindBy's own default object in every field,
        ''' so no field criteria are added. Only "Contacto_UsuarioAdmin = 0" remains, which returns
        ''' every non-admin contact. When no row matches, the result is Nothing, not an empty list.
        ''' </summary>
        Public Function GetContactsList() As List(Of CLS_EmployeeUserInfo)
            Dim Emp As List(Of CLS_EmployeeUserInfo) = FindBy(New CLS_EmployeeUserInfo)
            Return Emp
        End Function

        ''' <summary>
        ''' Builds one column/value/type entry per stored field and hands them to
        ''' Functions.InsertinBook under BookName. Contacto_Id is not sent. The return value is
        ''' whatever InsertinBook returns. A Nothing Contact is rejected before any field is read.
        ''' </summary>
        Public Function Insert(Contact As CLS_EmployeeUserInfo) As Integer
            Try
                If Contact Is Nothing Then
                    Throw New Exception("Contact information can not be nothing.")
                End If

                Dim ContactInfo As New List(Of CLS_FieldValues)
                With Contact
                    ContactInfo.Add(New CLS_FieldValues("ContactoEmpleado_RFC", .RFC, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("ContactoEmpleado_NumeroEmpleado", .NumEmpleado, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Direccion_Ciudad", .City, FieldType.Texto))
                    ' This line is the only one that passes an Integer without CType to String.
                    ' Update sends the same column through CType.
                    ContactInfo.Add(New CLS_FieldValues("ClaveProveedor", .ClientId, FieldType.Numero))
                    ContactInfo.Add(New CLS_FieldValues("Direccion_Colonia", .District, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Email", .Email, FieldType.Texto))
                    ' Extension is stored as text. A value of 0 is written as "0", and
                    ' GetContactInfo(Row) reads it back as 0.
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Ext", CType(.Extension, String), FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Fax", .Fax, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_FaxExt", .FaxExtension, FieldType.Texto))
                    ' Booleans are stored as 1 or 0. GetContactInfo(Row) treats only 1 as True, so
                    ' these flags round-trip.
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Activo", CType(IIf(.IsActive, 1, 0), String), FieldType.Numero))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_JefeConsOrg", CType(IIf(.IsWhoDecides, 1, 0), String), FieldType.Numero))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Nombre", .Name, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Password", .Password, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Puesto", .Position, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Direccion_CP", .PostCode, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Direccion_Estado", CType(.StateId, String), FieldType.Numero))
                    ContactInfo.Add(New CLS_FieldValues("Direccion_Calle", .Street, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Telefono", .Telephone, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Telefono2", .Telephone2, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Usuario", .UserName, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_CodigoDirectorio", .DirectoryCode, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Empresa", .Empresa, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Notas", .Notas, FieldType.Texto))
                End With

                Return Functions.InsertinBook(BookName, ContactInfo, Nothing, Me.ConnectionString)
            Catch ex As Exception
                Dim sErrorMsg As String = String.Format("Error while trying to insert the contact information. Msg: {0}", ex.Message)
                Console.WriteLine(sErrorMsg)
                Throw New Exception(sErrorMsg)
            End Try
        End Function

        ''' <summary>
        ''' Sends the same field list as Insert, plus Contacto_Id, to Functions.UpdateinBook, and
        ''' passes Contact.Id separately. There is no Nothing check: a Nothing Contact fails on the
        ''' first member access inside the With block. That error then reaches the caller wrapped by
        ''' the Catch below.
        ''' </summary>
        Public Function Update(Contact As CLS_EmployeeUserInfo) As Integer
            Try
                Dim ContactInfo As New List(Of CLS_FieldValues)
                With Contact
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Id", CType(.Id, String), FieldType.Numero))
                    ContactInfo.Add(New CLS_FieldValues("ContactoEmpleado_RFC", .RFC, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("ContactoEmpleado_NumeroEmpleado", .NumEmpleado, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Direccion_Ciudad", .City, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("ClaveProveedor", CType(.ClientId, String), FieldType.Numero))
                    ContactInfo.Add(New CLS_FieldValues("Direccion_Colonia", .District, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Email", .Email, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Ext", CType(.Extension, String), FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Fax", .Fax, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_FaxExt", .FaxExtension, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Activo", CType(IIf(.IsActive, 1, 0), String), FieldType.Numero))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_JefeConsOrg", CType(IIf(.IsWhoDecides, 1, 0), String), FieldType.Numero))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Nombre", .Name, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Password", .Password, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Puesto", .Position, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Direccion_CP", .PostCode, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Direccion_Estado", CType(.StateId, String), FieldType.Numero))
                    ContactInfo.Add(New CLS_FieldValues("Direccion_Calle", .Street, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Telefono", .Telephone, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Telefono2", .Telephone2, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Usuario", .UserName, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_CodigoDirectorio", .DirectoryCode, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Empresa", .Empresa, FieldType.Texto))
                    ContactInfo.Add(New CLS_FieldValues("Contacto_Notas", .Notas, FieldType.Texto))
                End With

                Return Functions.UpdateinBook(BookName, ContactInfo, Nothing, Contact.Id, Me.ConnectionString)
            Catch ex As Exception
                ' Builds its message by concatenation, but the caller sees the same shape as the
                ' other methods: a plain Exception with a prefix and the inner message.
                Dim sErrorMsg As String = "Error while trying to update the contact information. Msg: " & ex.Message
                Console.WriteLine(sErrorMsg)
                Throw New Exception(sErrorMsg)
            End Try
        End Function

        ''' <summary>
        ''' Query by example. Each field of User is compared with a newly constructed
        ''' CLS_EmployeeUserInfo, and only fields that differ from that default become "column =
        ''' value" terms joined with " And ". A field cannot be searched for its default value,
        ''' since that value is skipped. For example, City "Norte" and Name "N1" give
        ''' "Direccion_Ciudad = 'Norte' And Contacto_Nombre = 'N1' And Contacto_UsuarioAdmin = 0".
        ''' </summary>
        Public Function FindBy(User As CLS_EmployeeUserInfo) As List(Of CLS_EmployeeUserInfo)
            Dim contactList As List(Of CLS_EmployeeUserInfo) = Nothing
            Try
                If User Is Nothing Then
                    Throw New Exception("A user must be provided.")
                End If

                Dim cls_head As New CLS_MAESTRA
                cls_head.ConnectionString = Me.ConnectionString
                Dim HeaderTable As String = cls_head.GetHeaderTableName(BookName)

                ' An empty table name from CLS_MAESTRA means the book is not registered. The
                ' method throws instead of running SQL against an empty table name.
                If String.IsNullOrEmpty(HeaderTable) Then
                    Throw New Exception(String.Format("Table '{0}' was not found on database.", BookName))
                End If

                Dim Criteria As New StringBuilder()
                ' The baseline for "not set". Every string property that is trimmed below must be
                ' non-Nothing on both User and this object, because calling Trim on Nothing
                ' throws. DirectoryCode, Empresa and Notas use String.Compare instead, which
                ' accepts Nothing.
                Dim EmptyUser As New CLS_EmployeeUserInfo()
                With User
                    If .RFC.ToString.Trim <> EmptyUser.RFC.ToString.Trim Then
                        ' " And " is added only when a term is already present. This keeps the
                        ' first term free of a leading operator; the same check repeats for every
                        ' field.
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "ContactoEmpleado_RFC", sqlEscape(.RFC))
                    End If

                    If .NumEmpleado.ToString.Trim <> EmptyUser.NumEmpleado.ToString.Trim Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "ContactoEmpleado_NumeroEmpleado", sqlEscape(.NumEmpleado))
                    End If

                    If .City.ToString.Trim <> EmptyUser.City.ToString.Trim Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Direccion_Ciudad", sqlEscape(.City))
                    End If

                    If .ClientId <> EmptyUser.ClientId Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        ' ClientId and Id are inserted unquoted as numbers. The text columns are
                        ' quoted and passed through sqlEscape.
                        Criteria.AppendFormat("{0} = {1}", "ClaveProveedor", .ClientId)
                    End If

                    If .District.ToString.Trim <> EmptyUser.District.ToString.Trim Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Direccion_Colonia", sqlEscape(.District))
                    End If

                    If .Email.ToString.Trim <> EmptyUser.Email.ToString.Trim Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Contacto_Email", sqlEscape(.Email))
                    End If

                    ' The integer Extension is compared through its text form. It is then quoted,
                    ' because Contacto_Ext is a text column.
                    If .Extension.ToString.Trim <> EmptyUser.Extension.ToString.Trim Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Contacto_Ext", sqlEscape(CType(.Extension, String)))
                    End If

                    If .Fax.ToString.Trim <> EmptyUser.Fax.ToString.Trim Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Contacto_Fax", sqlEscape(.Fax))
                    End If

                    If .Id <> EmptyUser.Id Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = {1}", "Contacto_Id", .Id)
                    End If

                    If .Name.ToString.Trim <> EmptyUser.Name.ToString.Trim Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Contacto_Nombre", sqlEscape(.Name))
                    End If

                    If .Password.ToString.Trim <> EmptyUser.Password.ToString.Trim Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Contacto_Password", sqlEscape(.Password))
                    End If

                    If .Position.ToString.Trim <> EmptyUser.Position.ToString.Trim Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Contacto_Puesto", sqlEscape(.Position))
                    End If

                    If .PostCode.ToString.Trim <> EmptyUser.PostCode.ToString.Trim Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Direccion_CP", sqlEscape(.PostCode))
                    End If

                    If .StateId <> EmptyUser.StateId Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        ' StateId is quoted here, unlike ClientId and Id. The comparison with the
                        ' stored numeric value is left to the database.
                        Criteria.AppendFormat("{0} = '{1}'", "Direccion_Estado", .StateId)
                    End If

                    ' The test uses trimmed text, so a whitespace-only value counts as unset. A
                    ' value that passes is written untrimmed, so "Calle 5 " is searched with its
                    ' trailing space.
                    If .Street.ToString.Trim <> EmptyUser.Street.ToString.Trim.Trim Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Direccion_Calle", sqlEscape(.Street))
                    End If

                    If .Telephone.ToString.Trim <> EmptyUser.Telephone.ToString.Trim.Trim Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Contacto_Telefono", sqlEscape(.Telephone))
                    End If

                    If .Telephone2.ToString.Trim <> EmptyUser.Telephone2.ToString.Trim.Trim Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Contacto_Telefono2", sqlEscape(.Telephone2))
                    End If

                    ' The test ignores case, but the criterion uses the user name exactly as
                    ' given. How case is matched then depends on the database.
                    If .UserName.Trim.ToLower <> EmptyUser.UserName.Trim.ToLower Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Contacto_Usuario", sqlEscape(.UserName))
                    End If

                    ' A case-insensitive String.Compare with the default decides whether the field
                    ' counts as set. The stored value is still matched with "=".
                    If String.Compare(.DirectoryCode, EmptyUser.DirectoryCode, True) <> 0 Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Contacto_CodigoDirectorio", sqlEscape(.DirectoryCode))
                    End If

                    If String.Compare(.Empresa, EmptyUser.Empresa, True) <> 0 Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Contacto_Empresa", sqlEscape(.Empresa))
                    End If

                    If String.Compare(.Notas, EmptyUser.Notas, True) <> 0 Then
                        If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                        Criteria.AppendFormat("{0} = '{1}'", "Contacto_Notas", sqlEscape(.Notas))
                    End If

                End With

                ' This term is always appended, so the Where clause is never empty even when no
                ' field was set. Under SQL rules, rows whose Contacto_UsuarioAdmin is NULL or
                ' non-zero are excluded.
                If Criteria.ToString.Trim <> String.Empty Then Criteria.Append(" And ")
                Criteria.Append("Contacto_UsuarioAdmin = 0")


                Dim sSql As String = String.Format("Select * From {0} Where {1}", HeaderTable, Criteria.ToString)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSql, Me.ConnectionString)
                If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                    contactList = New List(Of CLS_EmployeeUserInfo)
                    ' Rows without a Contacto_Id are skipped. The list is created only when at
                    ' least one row came back, so an empty result returns Nothing.
                    For Each Row As DataRow In dt.Rows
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

        ''' <summary>
        ''' Returns only Contacto_Id, Contacto_Usuario and Contacto_Nombre for the whole employee
        ''' book, sorted by user name. Unlike FindBy, it applies no Contacto_UsuarioAdmin filter.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Dim dt As DataTable = Nothing
            Try
                Dim cls_head As New CLS_MAESTRA
                cls_head.ConnectionString = Me.ConnectionString
                Dim HeaderTable As String = cls_head.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(HeaderTable) Then
                    Dim sSql As String
                    sSql = String.Format("Select Contacto_Id, {0}, {1} From {2} Order by {0}", "Contacto_Usuario", "Contacto_Nombre", HeaderTable)
                    dt = SqlHelper.ExecuteDatatable(sSql, Me.ConnectionString)
                Else
                    Throw New Exception(String.Format("Table '{0}' was not found on database.", BookName))
                End If
            Catch ex As Exception
                Dim sErrorMsg As String = String.Format("Error while trying to obtain the simple help. Msg: {0}", ex.Message)
                Console.WriteLine(sErrorMsg)
                Throw New Exception(sErrorMsg)
            End Try
            Return dt
        End Function

        ''' <summary>
        ''' Same three columns as the other overload, from the header table of the given book,
        ''' limited to one Contacto_CodigoDirectorio value. The code goes through sqlEscape and is
        ''' quoted.
        ''' </summary>
        Public Function GetSimpleHelpTable(DirectoryCode As String, BookId As Integer) As DataTable
            Dim dt As DataTable = Nothing
            Try
                Dim cls_head As New CLS_MAESTRA
                cls_head.ConnectionString = Me.ConnectionString
                Dim HeaderTable As String = cls_head.GetHeaderTableName(BookId)
                If Not String.IsNullOrEmpty(HeaderTable) Then
                    Dim sSql As String
                    sSql = String.Format("Select Contacto_Id, Contacto_Usuario, Contacto_Nombre From {0} Where Contacto_CodigoDirectorio = '{1}' Order by Contacto_Usuario", HeaderTable, sqlEscape(DirectoryCode))
                    dt = SqlHelper.ExecuteDatatable(sSql, Me.ConnectionString)
                Else
                    Throw New Exception(String.Format("Table '{0}' was not found on database.", BookName))
                End If
            Catch ex As Exception
                Dim sErrorMsg As String = String.Format("Error while trying to obtain the simple help. Msg: {0}", ex.Message)
                Console.WriteLine(sErrorMsg)
                Throw New Exception(sErrorMsg)
            End Try
            Return dt
        End Function

        ''' <summary>
        ''' Builds a report of user, name, surname, state name and country name. Each non-empty
        ''' argument adds a "Like '%value%'" term, so matching is by substring. Under VB string
        ''' comparison a Nothing argument equals String.Empty, so it is skipped the same way as an
        ''' empty one.
        ''' </summary>
        Public Function GetReport(User As String, Name As String, Company As String) As DataTable
            Dim dt As DataTable = Nothing

            Try
                Dim cls_head As New CLS_MAESTRA
                cls_head.ConnectionString = Me.ConnectionString
                Dim HeaderTable As String = cls_head.GetHeaderTableName(BookName)
                ' These three table names are not checked; only HeaderTable is tested below. An
                ' unresolved name makes the SQL fail when it is run.
                Dim sTableDirCod As String = cls_head.GetHeaderTableName(BookName4HierarchyTreeByDepto)
                Dim sTableDivision As String = cls_head.GetHeaderTableName(BookName4Divisions)
                Dim sTableDepto As String = cls_head.GetHeaderTableName(BookName4Deptos)

                Dim FilterBuilder As New StringBuilder
                If User <> String.Empty Then
                    FilterBuilder.AppendFormat("{0} Like '%{1}%'", "Contacto_Usuario", sqlEscape(User))
                End If

                If Name <> String.Empty Then
                    If FilterBuilder.Length > 0 Then FilterBuilder.Append(" And ")
                    FilterBuilder.AppendFormat("{0} Like '%{1}%'", "Contacto_Nombre", sqlEscape(Name))
                End If
                If Company <> String.Empty Then
                    If FilterBuilder.Length > 0 Then FilterBuilder.Append(" And ")
                    FilterBuilder.AppendFormat("{0} Like '%{1}%'", "Contacto_Empresa", sqlEscape(Company))
                End If

                ' Only a missing employee table stops the report before the query runs.
                If HeaderTable IsNot Nothing AndAlso HeaderTable.Trim <> String.Empty Then
                    Dim sSql As String

                    ' Selects Contacto_Apellidos, a column GetContactInfo(Row) never reads, and
                    ' the State and Country name fields, aliased Estado and Pais.
                    sSql = String.Format("Select Ctacto.{0}, Ctacto.{1}, Ctacto.{2}, St." & State.NameField & " As Estado, C." & Country.NameField & " As Pais ",
                                         "Contacto_Usuario", "Contacto_Nombre", "Contacto_Apellidos")
                    ' Contacts are joined to the supplier book, and the state book is joined to
                    ' that, both on ClaveProveedor. The country book is then joined on the state's
                    ' country field. With tables T, D, S and P this yields "From T Ctacto Left
                    ' Join D Dep On Ctacto.ClaveProveedor = Dep.ClaveProveedor Left Join S St On
                    ' St.ClaveProveedor = Dep.ClaveProveedor Left Join P C On ...". Left joins
                    ' keep contacts with no match and give them NULL Estado and Pais.
                    sSql += String.Format("From {0} Ctacto Left Join {1} Dep On Ctacto.{2} = Dep.{2} Left Join " & sTableDivision & " St On St.{2} = Dep.{2} Left Join " &
                                          sTableDepto & " C On C." & State.CountryIdField & " = St." & State.CountryIdField & " ",
                                          HeaderTable, sTableDirCod, "ClaveProveedor")

                    ' "1 = 1" stands in when no argument was given, so the Where clause stays
                    ' valid and every contact is returned, sorted by name.
                    sSql += String.Format("Where {0} Order by {1}", If(FilterBuilder.Length > 0, FilterBuilder.ToString, "1 = 1"), "Contacto_Nombre")

                    dt = SqlHelper.ExecuteDatatable(sSql, Me.ConnectionString)
                Else
                    Dim sMsg As String = "No contact information was found."
                    Console.WriteLine(sMsg)
                    ' This message reaches the caller unchanged, because the Catch below rethrows
                    ' the caught exception itself.
                    Throw New Exception(sMsg)
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("Error while trying to find the contacts list. Msg: {0}", ex.Message)
                Console.WriteLine(Msg)
                ' Unlike every other method here, this one does not wrap the error. The prefixed
                ' message is only written to the console, and the caller receives the original
                ' exception.
                Throw ex
            End Try
            Return dt
        End Function

    End Class

End Namespace
