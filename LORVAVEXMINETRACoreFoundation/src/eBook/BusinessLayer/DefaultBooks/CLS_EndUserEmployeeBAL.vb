Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Configuration
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace eBook.BusinessLayer.DefaultBooks
''' <summary>
''' Business-layer entry point for employee end users. Lookups, searches, reports and saves pass
''' through to the data-access object in Clients, and validation runs locally. The class also builds
''' the book's field layout and structure, sends welcome emails from a stored template, and links a
''' help record to the book's PRO_PROC field. Except for EmailExists, every failing public method
''' writes a message to the console and rethrows a plain Exception whose message starts with a
''' Spanish prefix and ends with the inner message.
''' </summary>
Public Class CLS_EndUserEmployeeBAL
    Inherits CLS_BaseDefaultBook

    Public Const BookName As String = "eEmployeeUser"
    ''' <summary>
    ''' Template key used twice: VerifyWelcomeUserEmailTemplate creates the template under this
    ''' name, and both SendWelcomeEmail overloads look it up by the same name.
    ''' </summary>
    Protected Const WelcomeEmailTemplateName As String = "Publecom_WelcomeUser"
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Clients As New eBOOK.DataLayer.DefaultBooks.CLS_EndUserEmployeeDAL
    Public Const TemplateVersion As String = "4.2.0.2"

    Public Sub New()
        ' Replaces the instance created at the field declaration, so each instance starts with a
        ' fresh data-access object.
        Clients = New eBOOK.DataLayer.DefaultBooks.CLS_EndUserEmployeeDAL
    End Sub

    ''' <summary>
    ''' Reads and writes the connection string on Clients. The email-template objects are built from
    ''' this value too, so templates and users come from the same database.
    ''' </summary>
    Public Overloads Property ConnectionString() As String
        Get
            Return Clients.ConnectionString
        End Get
        Set(ByVal value As String)
            Clients.ConnectionString = value
        End Set
    End Property

    Public Overloads Function GetContactInfo(ByVal Id As Integer) As CLS_EmployeeUserInfo
        Return Clients.GetContactInfo(Id)
    End Function
    Public Overloads Function GetContactInfo(ByVal UserName As String) As CLS_EmployeeUserInfo
        GetContactInfo = Clients.GetContactInfo(UserName)
    End Function
    Public Overloads Function GetContactInfoByNumEmpleado(ByVal NumEmpleado As String) As CLS_EmployeeUserInfo
        GetContactInfoByNumEmpleado = Clients.GetContactInfoByNumEmpleado(NumEmpleado)
    End Function

    ''' <summary>
    ''' Returns whatever list the data-access layer produces for all employee users, without
    ''' filtering.
    ''' </summary>
    Public Overloads Function GetContactsList() As List(Of CLS_EmployeeUserInfo)
        GetContactsList = Clients.GetContactsList()
    End Function
    ''' <summary>
    ''' Looks up a user by both user name and password. Matching is done entirely in the data-access
    ''' layer.
    ''' </summary>
    Public Overloads Function GetContactInfo(ByVal UserName As String, ByVal Password As String) As CLS_EmployeeUserInfo
        GetContactInfo = Clients.GetContactInfo(UserName, Password)
    End Function

    Public Overloads Function GetContactInfoByClaveSupplier(ByVal ClaveSupplier As Integer) As CLS_EmployeeUserInfo
        GetContactInfoByClaveSupplier = Clients.GetContactInfoByClaveSupplier(ClaveSupplier)
    End Function

    Public Overloads Function GetSimpleHelpTable(ByVal DirectoryCode As String, ByVal BookId As Integer) As DataTable
        Return Clients.GetSimpleHelpTable(DirectoryCode, BookId)
    End Function

    ''' <summary>
    ''' Chooses between insert and update by Id. For example, a contact with Id 0 is inserted and Id
    ''' 42 is updated. The result is the value returned by Clients.Insert or Clients.Update.
    ''' </summary>
    Public Function Save(ByVal Contact As CLS_EmployeeUserInfo) As Integer
        Try
            If Not Contact Is Nothing Then
                If Contact.Id = 0 Then
                    Save = Clients.Insert(Contact)
                Else
                    Save = Clients.Update(Contact)
                End If
            Else : Throw New Exception("Client must be instantiated")
            End If
        Catch ex As Exception
            Dim Mensaje As String
            Mensaje = String.Format("Error al actualizar información de otro usuario: {0}", ex.Message)
            Console.WriteLine(Mensaje)
            ' Rethrows as a plain Exception, so callers lose the original exception type and see
            ' only the prefixed message.
            Throw New Exception(Mensaje)
        End Try
    End Function

    ''' <summary>
    ''' Checks Email, Name, Password and UserName in that order, and only the first empty field is
    ''' reported. It never returns False: it returns True or throws. A Nothing contact fails on the
    ''' first member access inside With and is wrapped the same way.
    ''' </summary>
    Public Function UserConfigurationIsValid(ByVal Contact As CLS_EmployeeUserInfo) As Boolean
        Dim Mensaje As String
        Try
            With Contact
                If String.IsNullOrEmpty(.Email) Then Throw New Exception("Por favor ingrese una dirección de correo electrónico")
                If String.IsNullOrEmpty(.Name) Then Throw New Exception("Por favor ingrese el nombre completo")
                If String.IsNullOrEmpty(.Password) Then Throw New Exception("Por favor ingrese una contraseña")
                If String.IsNullOrEmpty(.UserName) Then Throw New Exception("Por favor ingrese un nombre de usuario válido")
            End With
            Return True
        Catch ex As Exception
            Mensaje = "Cuenta incorrectamente configurada: " & ex.Message
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
    End Function


    ''' <summary>
    ''' Fills the welcome template with the contact's data and mails it to the contact's own
    ''' address. An empty Email or a missing template means nothing is sent and no error is raised.
    ''' Only a Nothing contact or a failure in lookup or sending throws.
    ''' </summary>
    Public Overridable Sub SendWelcomeEmail(ByVal Contact As CLS_EmployeeUserInfo)
        Try
            If Not Contact Is Nothing Then
                With Contact
                    If Not String.IsNullOrEmpty(.Email) Then
                        With New CLS_EmailTemplate With {.ConnectionString = ConnectionString}
                            ' A fresh template object per call, using this instance's connection
                            ' string. The template is read from storage each time.
                            Dim MailInfo As CLS_EmailTemplateInfo = .GetEmailTemplate(WelcomeEmailTemplateName)
                            If Not MailInfo Is Nothing Then
                                ' Placeholders are replaced one after another on the same body.
                                ' The default template from VerifyWelcomeUserEmailTemplate
                                ' contains SUPPLIER_ID, FAX, FULLNAME, PASSWORD and PHONE, so the
                                ' USERNAME and EMAIL replacements only take effect in templates
                                ' that were edited to include them.
                                MailInfo.Body = Replace(MailInfo.Body, "{SUPPLIER_ID}", Contact.ClientId)
                                MailInfo.Body = Replace(MailInfo.Body, "{FAX}", Contact.Fax)
                                MailInfo.Body = Replace(MailInfo.Body, "{FULLNAME}", Contact.Name)
                                MailInfo.Body = Replace(MailInfo.Body, "{PASSWORD}", Contact.Password)
                                MailInfo.Body = Replace(MailInfo.Body, "{PHONE}", Contact.Telephone)
                                MailInfo.Body = Replace(MailInfo.Body, "{USERNAME}", Contact.UserName)
                                MailInfo.Body = Replace(MailInfo.Body, "{EMAIL}", Contact.Email)
                                ' The recipient list always has exactly one entry, the contact's
                                ' Email, which is already known to be non-empty here.
                                Dim AddressList As New List(Of String)
                                AddressList.Add(Contact.Email)
                                .SendEmail(MailInfo, AddressList)
                            End If
                        End With
                    End If
                End With
            Else : Throw New Exception("Client must be instantiated")
            End If
        Catch ex As Exception
            Dim Mensaje As String
            Mensaje = "No fue posible enviar correo de bienvenida: " & ex.Message
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the single-argument overload. The only difference is that GeneralConfig is
    ''' passed through to SendEmail, so the sending settings come from the caller instead of the
    ''' template object's defaults.
    ''' </summary>
    Public Overridable Sub SendWelcomeEmail(ByVal Contact As CLS_EmployeeUserInfo, ByVal GeneralConfig As Welravia.EntityObjects.CLS_WelraviaConfigurationInfo)
        Try
            If Not Contact Is Nothing Then
                With Contact
                    If Not String.IsNullOrEmpty(.Email) Then
                        With New CLS_EmailTemplate With {.ConnectionString = ConnectionString}
                            Dim MailInfo As CLS_EmailTemplateInfo = .GetEmailTemplate(WelcomeEmailTemplateName)
                            If Not MailInfo Is Nothing Then
                                MailInfo.Body = Replace(MailInfo.Body, "{SUPPLIER_ID}", Contact.ClientId)
                                MailInfo.Body = Replace(MailInfo.Body, "{FAX}", Contact.Fax)
                                MailInfo.Body = Replace(MailInfo.Body, "{FULLNAME}", Contact.Name)
                                MailInfo.Body = Replace(MailInfo.Body, "{PASSWORD}", Contact.Password)
                                MailInfo.Body = Replace(MailInfo.Body, "{PHONE}", Contact.Telephone)
                                MailInfo.Body = Replace(MailInfo.Body, "{USERNAME}", Contact.UserName)
                                MailInfo.Body = Replace(MailInfo.Body, "{EMAIL}", Contact.Email)

                                Dim AddressList As New List(Of String)
                                AddressList.Add(Contact.Email)
                                ' Sending with the caller-supplied configuration. Placeholder
                                ' substitution above is identical to the other overload.
                                .SendEmail(MailInfo, AddressList, GeneralConfig)
                            End If
                        End With
                    End If
                End With
            Else : Throw New Exception("Client must be instantiated")
            End If
        Catch ex As Exception
            Dim Mensaje As String
            Mensaje = "No fue posible enviar correo de bienvenida: " & ex.Message
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
    End Sub


#Region "Métodos estáticos"

    ''' <summary>
    ''' Has no access modifier, which makes it Public in Visual Basic. It delegates the
    ''' contact-plus-book lookup to the data-access layer.
    ''' </summary>
    Overloads Function GetContactInfo(ByVal ContactId As Integer, ByVal BookId As Integer) As CLS_EmployeeUserInfo
        Return Clients.GetContactInfo(ContactId, BookId)
    End Function

    ''' <summary>
    ''' Builds the book's field list. The two employee-specific fields, PASSWORD and DIRECCION, come
    ''' first, followed by every field from the base end-user collection, so the result always has
    ''' two more entries than EndUser.EndUserFieldCollection returns.
    ''' </summary>
    Public Shared Function EndUserEmployeeFieldCollection() As CLS_Template_Field_Collection
        Try
            EndUserEmployeeFieldCollection = New CLS_Template_Field_Collection

            ' One variable is reused for both fields. Each field gets a new instance before being
            ' configured, so the two entries added to the collection are distinct objects.
            Dim CampoOpinion As New CLS_Template_Fields
            CampoOpinion = New CLS_Template_Fields
            With CampoOpinion
                .BaseField = 0
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "PASSWORD"
                .FieldName = "PASSWORD"
                .FieldType = "TEXTAREA"
                .isMandatory = True
                .Length = 20
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                ' Marks the password field for the NIP special validation. The welcome template
                ' also labels the password as NIP.
                .SpecialValidation = "NIP"
                .TabIndex = 0
                .Width = 112
                .Hide = False
            End With
            EndUserEmployeeFieldCollection.Add(CampoOpinion)
            CampoOpinion = New CLS_Template_Fields
            With CampoOpinion
                .BaseField = 0
                .Coord_X = 0
                ' Placed 120 units below the password field, with tab index 16 so it comes after
                ' the fields that precede it in tab order.
                .Coord_Y = 120
                .Description = "DIRECCION"
                .Documentation = "DIRECCION"
                .FieldName = "DIRECCION"
                .FieldType = "TEXTAREA"
                .isMandatory = True
                .Length = 300
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 16
                .Width = 437
            End With
            EndUserEmployeeFieldCollection.Add(CampoOpinion)
            ' Base end-user fields are appended after the employee fields, so their relative order
            ' and properties are kept exactly as EndUser returns them.
            For Each Opinion As CLS_Template_Fields In EndUser.EndUserFieldCollection()
                EndUserEmployeeFieldCollection.Add(Opinion)
            Next
        Catch ex As Exception
            Dim Message As String
            Message = String.Format("Error al obtener lista base de campos para EndUser.: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Assembles the book definition from three pieces: a book record, a template built from
    ''' EndUserEmployeeFieldCollection, and the description eEmployeeUser. AssemblyName is passed
    ''' through unchanged to CLS_BookStructure.
    ''' </summary>
    Public Function GetEndUserEmployeeBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim strBookDescription = "eEmployeeUser"
            Dim NuevoLibro As New CLS_BookInfo
            With NuevoLibro
                ' Folio numbering starts at 1 for both the current and the initial folio.
                .ActualFolio = 1
                .InitialFolio = 1
                ' The last user is taken from the global gUsuario, so a logged-in user must be set
                ' before this runs.
                .LastUser = gUsuario.Login
                .Name = "eEndUserEmployee"
                .HeaderTableName = "eEndUserEmployee"
                .Description = "eeEndUserEmployee"
                .Status = CLS_BookInfo.eStatus.Active
                .IsInternalBook = True
            End With

            Dim T As New CLS_Template
            With T
                .Description = "eEndUserEmployee"
                ' The field list is rebuilt on every call. Changes to the base EndUser fields are
                ' picked up each time the structure is generated.
                .Fields = EndUserEmployeeFieldCollection()
                .Version = "3.10.8.24"
                .TemplateType = CLS_TemplateInfo.eType.classic
            End With
            Return New CLS_BookStructure(AssemblyName, NuevoLibro, strBookDescription, T)
        Catch ex As Exception
            Dim Message As String = String.Format("No fue posible generar estructura de libro base para eEndUserEmployee: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Query-by-example search: the data-access layer receives the whole object, and the methods
    ''' below set only the one property they search by.
    ''' </summary>
    Public Overloads Function FindBy(ByVal User As EntityObjects.DefaultBooks.CLS_EmployeeUserInfo) As List(Of CLS_EmployeeUserInfo)
        Return Clients.FindBy(User)
    End Function


    Public Overloads Function GetSimpleHelpTable() As DataTable
        GetSimpleHelpTable = Clients.GetSimpleHelpTable()
    End Function

    ''' <summary>
    ''' Report filtered by user, name and company. Filtering is done in the data-access layer.
    ''' </summary>
    Public Overloads Function GetReport(ByVal User As String, ByVal Name As String, ByVal Company As String) As DataTable
        GetReport = Clients.GetReport(User, Name, Company)
    End Function

    ''' <summary>
    ''' Searches with a contact whose only set property is UserName. It returns True when the result
    ''' is a non-empty list and False for Nothing or an empty list. A null or empty name throws
    ''' instead of returning False.
    ''' </summary>
    Public Overloads Function UserExists(ByVal UserName As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(UserName) Then

                Dim Authentications As List(Of CLS_EmployeeUserInfo) = Clients.FindBy(New CLS_EmployeeUserInfo With {.UserName = UserName})
                Return If(Not Authentications Is Nothing AndAlso Authentications.Count > 0, True, False)

            Else : Throw New Exception("El nombre de usuario no es válido")
            End If
        Catch ex As Exception
            Dim Mensaje As String
            Mensaje = "El nombre de usuario no es válido: " & ex.Message
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as UserExists, but the example object carries only NumEmpleado. An empty
    ''' employee number is reported with the user-name message.
    ''' </summary>
    Public Overloads Function UserExistsByNumEmpleado(ByVal NumEmpleado As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(NumEmpleado) Then

                Dim Authentications As List(Of CLS_EmployeeUserInfo) = Clients.FindBy(New CLS_EmployeeUserInfo With {.NumEmpleado = NumEmpleado})
                Return If(Not Authentications Is Nothing AndAlso Authentications.Count > 0, True, False)

            Else : Throw New Exception("El nombre de usuario no es válido")
            End If
        Catch ex As Exception
            Dim Mensaje As String
            Mensaje = "El nombre de usuario no es válido: " & ex.Message
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
    End Function

    ''' <summary>
    ''' Same existence check keyed on Email. It has no Try, so an empty Email and any failure from
    ''' FindBy reach the caller unwrapped and without a console message.
    ''' </summary>
    Public Function EmailExists(ByVal Email As String) As Boolean
        If Not String.IsNullOrEmpty(Email) Then
            Dim Authentications As List(Of CLS_EmployeeUserInfo) = Clients.FindBy(New CLS_EmployeeUserInfo With {.Email = Email})
            Return If(Not Authentications Is Nothing AndAlso Authentications.Count > 0, True, False)
        Else : Throw New Exception("El nombre de usuario no es válido")
        End If
    End Function


    ''' <summary>
    ''' Returns True only when the name is 7 to 14 characters long and at least one stored user has
    ''' it. For example, a 6-character name returns False without querying, and a 10-character name
    ''' returns True only if FindBy finds a match. Any other non-empty input falls through to the
    ''' implicit False.
    ''' </summary>
    Public Function UserIsValid(ByVal UserName As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(UserName) Then
                If UserName.Length > 6 AndAlso UserName.Length < 15 Then
                    Dim Authentications As List(Of CLS_EmployeeUserInfo) = Clients.FindBy(New CLS_EmployeeUserInfo With {.UserName = UserName})
                    Dim Existe As Boolean = If(Not Authentications Is Nothing AndAlso Authentications.Count > 0, True, False)
                    If Existe = True Then
                        Return True
                    End If
                End If
            Else
                Throw New Exception("El nombre de usuario no es válido")
            End If
        Catch ex As Exception
            Dim Mensaje As String
            Mensaje = "El nombre de usuario no es válido: " & ex.Message
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
    End Function
    ''' <summary>
    ''' Checks length only: 9 to 14 characters returns True. For example, an 8-character password
    ''' reaches Return Nothing, which converts to False. A null or empty password throws.
    ''' </summary>
    Public Shared Function PasswordIsValid(ByVal Password As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(Password) Then
                If Password.Length > 8 AndAlso Password.Length < 15 Then
                    Return True
                End If
            Else : Throw New Exception("El nombre de usuario no es válido")
            End If
        Catch ex As Exception
            Dim Mensaje As String
            Mensaje = String.Format("La contraseña es inválida: {0}", ex.Message)
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)

        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' Creates the welcome template only when the lookup returns Nothing or a record whose Id is
    ''' not positive. An existing template is never overwritten, so calling this repeatedly is
    ''' harmless. It should run before SendWelcomeEmail, which silently sends nothing when the
    ''' template is missing.
    ''' </summary>
    Public Sub VerifyWelcomeUserEmailTemplate()
        Try
            Dim EmailTemplate As New CLS_EmailTemplate With {.ConnectionString = ConnectionString}
            Dim MailInfo As CLS_EmailTemplateInfo = EmailTemplate.GetEmailTemplate(WelcomeEmailTemplateName)
            If MailInfo Is Nothing OrElse MailInfo.Id <= 0 Then
                MailInfo = New CLS_EmailTemplateInfo
                With MailInfo
                    .Name = WelcomeEmailTemplateName
                    .DisplayName = "Publecom: Bienvenida a Portal de Proveedores"
                    .EmailSender = "noreply@portal.example"
                    .Subject = "¡Bienvenido a PUBLECOM!"
                    ' The default body is HTML declared as iso-8859-1. It carries the SUPPLIER_ID,
                    ' FAX, FULLNAME, PASSWORD and PHONE placeholders that SendWelcomeEmail fills
                    ' in.
                    .Body = "<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1""></head><body><p><strong><em>Comentarios/Dudas/Aclaraciones/Sugerencias</em></strong></p>" & _
                            "<p>FAVOR DE NO RESPONDER A ESTE CORREO ELECTRONICO YA QUE ES AUTOMATICO Y LAS RESPUESTAS NO SERAN CONTESTADAS.</p>" & _
                            "<p>Para cualquier comentario, duda, aclaración o sugerencia,  favor de contactarnos via telefónica o via  correo electrónico a la siguiente dirección:</p>" & _
                            "<p></p></div>" & _
                            "<p><strong> INFORMACION:</strong></p>" & _
                            "<p>URL: www.portal.example</p>" & _
                            "<p>Bienvenido a PUBLECOM el nuevo portal para la recepción electrónica de facturas. Agradecemos sus comentarios y sugerencias para lograr ofrecerle el mejor servicio a su empresa.</p>" & _
                            "<p>USUARIO: {SUPPLIER_ID}</p>" & _
                            "<p>Fax {FAX}</p>" & _
                            "<p>NOMBRE: {FULLNAME}</p>" & _
                            "<p>NIP: {PASSWORD}</p>" & _
                            "<p>TELEFONO: {PHONE}</p><p></p><p></p><p></p><p></p></body></html>"
                End With
                ' Saved under WelcomeEmailTemplateName, so the next lookup by that name finds this
                ' record and skips creation.
                EmailTemplate.Save(MailInfo)
            End If
        Catch ex As Exception
            Dim Message As String
            Message = String.Format("Error al verificar plantilla de correo para EndUser.: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub

#Region "Ayuda"

    ''' <summary>
    ''' Returns the Id of the help record for this book, creating it if no record has the
    ''' description Ayuda de Usuario. If the book is not found (BookId of 0 or less), the function
    ''' returns 0 and nothing is created.
    ''' </summary>
    Public Shared Function GetOrCreateHelp() As Integer
        Try
            Dim L As New CLS_Book
            Dim BookId As Integer = L.GetId("eEndUserEmployee")
            Dim TableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName("eEndUserEmployee")
            If BookId > 0 Then
                Dim H As New eBOOK.DataLayer.CLS_HELP
                Dim TabEst As New EntityObjects.CLS_TabEstInfo
                With TabEst
                    .Description = "Ayuda de Usuario"
                    ' The search runs before Code, Field1, Header1 and TableName are filled in, so
                    ' it matches on Description alone. The first record found is reused.
                    Dim ListTabEst As List(Of EntityObjects.CLS_TabEstInfo) = H.FindBy(TabEst)
                    If Not ListTabEst Is Nothing AndAlso ListTabEst.Count > 0 Then
                        GetOrCreateHelp = ListTabEst.Item(0).Id
                    Else
                        .Field1 = "INICIALES"
                        ' The code is built from the book Id. For example, BookId 7 gives
                        ' LISTAUSUARIOS7.
                        .Code = String.Format("LISTAUSUARIOS{0}", BookId.ToString())
                        .Header1 = "Captura"
                        .TableName = TableName
                        ' Returns the value from H.Insert as this function's result.
                        Return H.Insert(TabEst)
                    End If
                End With
            End If
        Catch ex As Exception
            Dim Message As String
            Message = String.Format("Error al obtener/crear la ayuda para Usuarios Internos EndUserTV: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Links the help record from GetOrCreateHelp to the first PRO_PROC field in section E of this
    ''' book's template. A HelpId that is already non-zero is left unchanged. When no such field
    ''' exists, nothing is saved.
    ''' </summary>
    Public Overrides Sub VerifyHelpinFields()

        Try
            Dim Help As Integer = GetOrCreateHelp()
            Dim L As New CLS_Book
            ' The book is loaded by Book_Name. If it is not found, reading TemplateId on the next
            ' line fails and the error is rethrown through the Catch below.
            Dim B As CLS_BookInfo = L.GetBook(Book_Name)

            Dim Fields As New CLS_Template_Fields With {.FieldName = "PRO_PROC", .SectionType = "E", .TemplateId = B.TemplateId}
            Dim FoundFields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(Fields)
            Dim Field As CLS_Template_Fields
            If Not FoundFields Is Nothing AndAlso FoundFields.Count > 0 Then
                Field = FoundFields.Item(0)
                ' Only an unset HelpId is filled in, so running this repeatedly neither overwrites
                ' a help link chosen elsewhere nor saves again. If GetOrCreateHelp returned 0, the
                ' assignment leaves the field as it was.
                If Field.HelpId = 0 Then
                    Field.HelpId = Help
                    Field.Save()
                End If
            End If
        Catch ex As Exception


            Dim Message As String = String.Format("Error al verificar que campos requieren Ayudas en MarcaTV: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub

#End Region

#End Region
    ''' <summary>
    ''' Book record name used for lookups through CLS_Book. It matches the literal name given to the
    ''' book in GetEndUserEmployeeBookStructure and the name GetOrCreateHelp uses to find the book.
    ''' </summary>
    Public Overrides ReadOnly Property Book_Name As String
        Get
            Return "eEndUserEmployee"
        End Get
    End Property
End Class
End Namespace
