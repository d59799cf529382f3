Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks

    ''' <summary>
    ''' Business wrapper around one CLS_EndUserSupplierDAL for the contacts book. Lookups and saves
    ''' pass straight to that DAL. The class adds argument checks, builds the welcome email, builds
    ''' the book's field template and sets up the user-name help that VerifyHelpinFields applies.
    ''' Most methods catch any exception, write a message to the console and rethrow a plain
    ''' Exception whose text adds the original message, so callers get the message but not the
    ''' original exception type.
    ''' </summary>
    Public Class EndUserSupplier
        Inherits CLS_BaseDefaultBook

#Region "Properties"

        ''' <summary>
        ''' Key used to look the book up by name in GetOrCreateHelp and, through Book_Name, in
        ''' VerifyHelpinFields. GetEndUserBookStructure writes the same text as a literal for the
        ''' book's Name and HeaderTableName, so all three must change together.
        ''' </summary>
        Public Const BookName As String = "eEndUser"
        ''' <summary>
        ''' Name under which both SendWelcomeEmail overloads fetch the template and
        ''' VerifyWelcomeUserEmailTemplate creates it. These must agree, or the send finds no
        ''' template and silently does nothing.
        ''' </summary>
        Protected Const WelcomeEmailTemplateName As String = "Lanlavio_WelcomeUser"
        ''' <summary>
        ''' Every data call of this class goes through this single instance. The constructor assigns
        ''' a fresh one, replacing the instance made here before any method can use it.
        ''' </summary>
        Private oClientDAL As New CLS_EndUserSupplierDAL
        ''' <summary>
        ''' Stamped as the Version of the template built in GetEndUserBookStructure.
        ''' </summary>
        Public Const TemplateVersion As String = "4.2.0.2"

#End Region

#Region "Constructors"

        Public Sub New()
            oClientDAL = New CLS_EndUserSupplierDAL
        End Sub

#End Region

#Region "Operators"

        ''' <summary>
        ''' Stored on the DAL rather than in this class, so setting it configures every data call.
        ''' SendWelcomeEmail and VerifyWelcomeUserEmailTemplate read it back to point their
        ''' email-template object at the same database.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return oClientDAL.ConnectionString
            End Get
            Set(ByVal value As String)
                oClientDAL.ConnectionString = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' The GetContactInfo overloads differ only in the key handed to the DAL: id, user name,
        ''' user name with password, or contact id with book id. The result, including whatever a
        ''' failed lookup returns, comes back from the DAL unchanged.
        ''' </summary>
        Public Function GetContactInfo(ByVal Id As Integer) As CLS_ContactUserInfo
            Return oClientDAL.GetContactInfo(Id)
        End Function

        Public Function GetContactInfo(ByVal UserName As String) As CLS_ContactUserInfo
            Return oClientDAL.GetContactInfo(UserName)
        End Function

        Public Function GetContactsList() As List(Of CLS_ContactUserInfo)
            Return oClientDAL.GetContactsList
        End Function

        ''' <summary>
        ''' Both user name and password go to the DAL, which decides whether they match. This layer
        ''' adds no check of its own.
        ''' </summary>
        Public Function GetContactInfo(ByVal UserName As String, ByVal Password As String) As CLS_ContactUserInfo
            Return oClientDAL.GetContactInfo(UserName, Password)
        End Function
        Public Function GetContactInfoByClaveSupplier(ByVal ClaveSupplier As Integer) As CLS_ContactUserInfo
            Return oClientDAL.GetContactInfoByClaveSupplier(ClaveSupplier)
        End Function

        Public Function GetSimpleHelpTable(ByVal DirectoryCode As String, ByVal BookId As Integer) As DataTable
            Return oClientDAL.GetSimpleHelpTable(DirectoryCode, BookId)
        End Function

        ''' <summary>
        ''' Chooses insert or update by Id. A value of 0 means a contact not yet stored; any other
        ''' value, negative included, is sent to Update. Returns the integer the DAL returns for
        ''' whichever operation ran.
        ''' </summary>
        Public Function Save(ByVal Contact As CLS_ContactUserInfo) As Integer
            Try

                If Contact IsNot Nothing Then
                    If Contact.Id = 0 Then
                        Return oClientDAL.Insert(Contact)
                    Else
                        Return oClientDAL.Update(Contact)
                    End If
                Else
                    ' A null contact raises here and is caught just below. The caller then
                    ' receives "Error saving Client information" with this text appended after a
                    ' line break.
                    Throw New Exception("Bad argument passed in Save Contact method")
                End If
            Catch ex As Exception
                Dim msg As String

                msg = String.Format("Error saving Client information. See details:" & vbNewLine &
                                       "{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Returns True or throws; it never returns False. Checks run in the order Email, Name,
        ''' Password, UserName and stop at the first one that is null or empty. For example, a
        ''' contact missing both Name and UserName reports only Name. A null Contact fails inside
        ''' the With block and comes back through the same wrapped message.
        ''' </summary>
        Public Function UserConfigurationIsValid(ByVal Contact As CLS_ContactUserInfo) As Boolean
            Try


                With Contact
                    If String.IsNullOrEmpty(.Email) Then
                        Throw New Exception("Email áddress is required to start session")
                    End If
                    If String.IsNullOrEmpty(.Name) Then
                        Throw New Exception("Name is required to start session")
                    End If
                    If String.IsNullOrEmpty(.Password) Then
                        Throw New Exception("Password is required to start session")
                    End If
                    If String.IsNullOrEmpty(.UserName) Then
                        Throw New Exception("User Name is required to start session")
                    End If
                End With
                Return True
            Catch ex As Exception
                Dim msj As String
                msj = "Error verifying information. See details:" & vbNewLine & ex.Message
                Console.WriteLine(msj)
                Throw New Exception(msj)
            End Try
        End Function

        ''' <summary>
        ''' Fills the stored welcome template with the contact's values and mails it to the
        ''' contact's own address only. An empty Email or a missing template sends nothing and
        ''' raises nothing. Only a null Contact, or a failure while fetching or sending, raises an
        ''' error.
        ''' </summary>
        Public Overridable Sub SendWelcomeEmail(ByVal Contact As CLS_ContactUserInfo)
            Try
                If Contact IsNot Nothing Then
                    With Contact
                        If Not String.IsNullOrEmpty(.Email) Then
                            ' A new email-template object is created on each call and given this
                            ' class's connection string, so the template is read from the same
                            ' database the contact DAL uses.
                            Dim bl As New BusinessLayer.InternalBooks.CLS_EmailTemplate()
                            bl.ConnectionString = Me.ConnectionString
                            Dim Template As EntityObjects.InternalBooks.CLS_EmailTemplateInfo = bl.GetEmailTemplate(WelcomeEmailTemplateName)
                            If Template IsNot Nothing Then
                                ' Each placeholder is replaced wherever it occurs, one after
                                ' another in this order. A placeholder the body uses but this list
                                ' lacks stays as literal text in the sent mail. The default body
                                ' created by VerifyWelcomeUserEmailTemplate uses only %ClientName%
                                ' and %ClientUserAccount%.
                                Template.Body = Replace(Template.Body, "%ClientId%", Contact.ClientId)
                                Template.Body = Replace(Template.Body, "%ClientFax%", Contact.Fax)
                                Template.Body = Replace(Template.Body, "%ClientName%", Contact.Name)
                                Template.Body = Replace(Template.Body, "%ClientPassword%", Contact.Password)
                                Template.Body = Replace(Template.Body, "%ClientPhone%", Contact.Telephone)
                                Template.Body = Replace(Template.Body, "%ClientUserAccount%", Contact.UserName)
                                Template.Body = Replace(Template.Body, "%ClientEmailAddress%", Contact.Email)
                                ' Single-recipient list, built from the same Email already checked
                                ' as non-empty above.
                                Dim addresses As New List(Of String)
                                addresses.Add(Contact.Email)
                                bl.SendEmail(Template, addresses)
                            End If
                        End If
                    End With
                Else
                    Throw New Exception("Bad argument passed in Save Contact method")
                End If
            Catch ex As Exception
                Dim msg As String
                msg = "Error sending registration Email. See details:" & vbNewLine & ex.Message
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Same composition as the one-argument overload, except that GeneralConfig is passed to
        ''' SendEmail along with the template and recipient. Any change to the placeholder list has
        ''' to be made in both overloads.
        ''' </summary>
        Public Overridable Sub SendWelcomeEmail(ByVal Contact As CLS_ContactUserInfo, ByVal GeneralConfig As CoreFoundation.Welravia.EntityObjects.CLS_WelraviaConfigurationInfo)
            Try
                If Contact IsNot Nothing Then
                    With Contact
                        If Not String.IsNullOrEmpty(.Email) Then
                            Dim bl As New BusinessLayer.InternalBooks.CLS_EmailTemplate()
                            bl.ConnectionString = Me.ConnectionString
                            Dim Template As EntityObjects.InternalBooks.CLS_EmailTemplateInfo = bl.GetEmailTemplate(WelcomeEmailTemplateName)
                            If Template IsNot Nothing Then
                                Template.Body = Replace(Template.Body, "%ClientId%", Contact.ClientId)
                                Template.Body = Replace(Template.Body, "%ClientFax%", Contact.Fax)
                                Template.Body = Replace(Template.Body, "%ClientName%", Contact.Name)
                                Template.Body = Replace(Template.Body, "%ClientPassword%", Contact.Password)
                                Template.Body = Replace(Template.Body, "%ClientPhone%", Contact.Telephone)
                                Template.Body = Replace(Template.Body, "%ClientUserAccount%", Contact.UserName)
                                Template.Body = Replace(Template.Body, "%ClientEmailAddress%", Contact.Email)
                                Dim addresses As New List(Of String)
                                addresses.Add(Contact.Email)
                                bl.SendEmail(Template, addresses, GeneralConfig)
                            End If
                        End If
                    End With
                Else
                    Throw New Exception("Bad argument passed in Save Contact method")
                End If
            Catch ex As Exception
                Dim msg As String
                msg = "Error sending registration Email. See details:" & vbNewLine & ex.Message
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        Public Function GetContactInfo(ByVal ContactId As Integer, ByVal BookId As Integer) As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo
            Return oClientDAL.GetContactInfo(ContactId, BookId)
        End Function

        ''' <summary>
        ''' Shared builder of the contacts book's field definitions, used by GetEndUserBookStructure
        ''' as the template's Fields. Fields are added in the order written, which is independent of
        ''' TabIndex. For example, "User Name" is added first with TabIndex 0, while "Full Name" and
        ''' "User Id" both use 2. Coord_X and Coord_Y give each field's position. Any exception
        ''' while building is wrapped like in the other methods.
        ''' </summary>
        Public Shared Function EndUserFieldCollection() As CLS_Template_Field_Collection
            Try
                Dim oCollection As New CLS_Template_Field_Collection
                ' f is only a second name for the current oField. Setting f to Nothing after each
                ' block leaves oField and the object already added untouched.
                Dim oField As New CLS_Template_Fields
                Dim f As CLS_Template_Fields

                f = oField

                f.Coord_X = 1
                f.Coord_Y = 13
                f.Description = "User Name"
                f.Documentation = "User Name to logon de system."
                ' VerifyHelpinFields finds this field by the FieldName "User Name" and the
                ' E_CONTACT section to attach the user-name help, so renaming it breaks that link.
                f.FieldName = "User Name"
                f.FieldType = eFieldType.E_TEXT_FIELD
                f.isMandatory = True
                f.Length = 300
                f.Letter = String.Empty
                f.Read_Only = False
                f.SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                f.TabIndex = 0
                f.Width = 300
                f = Nothing
                oCollection.Add(oField)

                ' Each block starts from a fresh instance, so no property set for an earlier
                ' field, such as Hide or Width, carries over into the next one.
                oField = New CLS_Template_Fields
                f = oField

                f.Coord_X = 0
                f.Coord_Y = 237
                f.Description = "Notes"
                f.Documentation = "Enter extra information"
                f.FieldName = "GLOSS_NOTE_INFO"
                f.FieldType = eFieldType.E_TEXT_FIELD
                f.isMandatory = False
                f.Length = 200
                f.Letter = String.Empty
                f.Read_Only = False
                f.SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                f.TabIndex = 10
                f.Width = 150
                f = Nothing
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                f = oField

                f.Coord_X = 5
                f.Coord_Y = 5
                f.Description = "User Id"
                f.Documentation = "This field allow user know Id of user"
                f.FieldName = "User Id"
                ' E_AUTOINCREMENTABLE_FIELD is the only field type here whose value differs from
                ' the text type. This field is also marked read-only and hidden.
                f.FieldType = eFieldType.E_AUTOINCREMENTABLE_FIELD
                f.isMandatory = False
                f.Length = 15
                f.Letter = String.Empty
                f.Read_Only = True
                f.SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                f.TabIndex = 2
                f.Hide = True
                f = Nothing
                oCollection.Add(oField)
                oField = New CLS_Template_Fields

                With oField
                    .Coord_X = 305
                    .Coord_Y = 5
                    .Description = "Password"
                    .Documentation = "to logon your user this must be equal to what you register in system"
                    .FieldName = "User Password"
                    .FieldType = eFieldType.E_TEXT_FIELD
                    .isMandatory = False
                    ' isPassword is set on this field only, and it is also marked Read_Only and
                    ' Hide.
                    .isPassword = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 4
                    .Hide = True
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "State"
                    .Documentation = "Tax Payer Identification Type"
                    .FieldName = "RFC_ID_TYPE"
                    ' E_OTHER has the same value as E_TEXT_FIELD, so the stored type matches a
                    ' text field. These help-filled fields differ only by a non-empty Letter
                    ' naming the help, here "TAXPAYER_TYPES_HELP". Several of them also use Length
                    ' 0.
                    .FieldType = eFieldType.E_OTHER
                    .isMandatory = False
                    .Length = 0
                    .Letter = "TAXPAYER_TYPES_HELP"
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 16
                    .Hide = True
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 0
                    .Coord_Y = 36
                    .Description = "Full Name"
                    .Documentation = "What is your full name"
                    .FieldName = "Full Name"
                    .FieldType = eFieldType.E_TEXT_FIELD
                    .isMandatory = False
                    .IsEmail = True
                    .Length = 400
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 2
                    .Width = 250
                    .Hide = False
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 0
                    .Coord_Y = 58
                    .Description = "Email"
                    .Documentation = "All information will be send to this email, if you have doubts this can be your first help"
                    .FieldName = "User Email"
                    .FieldType = eFieldType.E_TEXT_FIELD
                    .isMandatory = False
                    .IsEmail = True
                    .Length = 400
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 3
                    .Width = 112
                    .Hide = False
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 0
                    .Coord_Y = 103
                    .Description = "Evaluation"
                    .Documentation = "Indicate the evaluation level and user services"
                    .FieldName = "Evaluation Level"
                    .FieldType = eFieldType.E_OTHER
                    .isMandatory = False
                    .IsEmail = True
                    .Length = 0
                    .Letter = "EVALUATION_LEVEL"
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 5
                    .Hide = False
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields

                With oField
                    .Coord_X = 0
                    .Coord_Y = 82
                    .Description = "Contact Phone"
                    .Documentation = "This phone will be use to call for help"
                    .FieldName = "Telephone"
                    .FieldType = eFieldType.E_TEXT_FIELD
                    .isMandatory = False
                    .IsEmail = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 4
                    .Hide = False
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 500
                    .Coord_Y = 85
                    .Description = "Phone Extension"
                    .Documentation = "Contact Phone Extension"
                    .FieldName = "Extension"
                    .FieldType = eFieldType.E_OTHER
                    .isMandatory = False
                    .IsEmail = True
                    .Length = 100
                    .Letter = "NUMBER_HELP"
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 36
                    .Hide = True
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 0
                    .Coord_Y = 261
                    .Description = "Cellular Phone"
                    .Documentation = "Indicate a personal phone"
                    .FieldName = "CELLULAR_PHONE"
                    .FieldType = eFieldType.E_TEXT_FIELD
                    .isMandatory = True
                    .IsEmail = True
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 11
                    .Width = 350
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 0
                    .Coord_Y = 125
                    .Description = "Street"
                    .Documentation = "User Address Street"
                    .FieldName = "DOM_STREET"
                    .FieldType = eFieldType.E_TEXT_FIELD
                    .isMandatory = False
                    .Length = 200
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 6
                    .Width = 112
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 0
                    .Coord_Y = 147
                    .Description = "Between"
                    .Documentation = "User Address Street"
                    .FieldName = "DOM_BETWEEN"
                    .FieldType = eFieldType.E_TEXT_FIELD
                    .isMandatory = False
                    .Length = 200
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 7
                    .Hide = False
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 0
                    .Coord_Y = 170
                    .Description = "Ext./Int."
                    .Documentation = "User Address Street"
                    .FieldName = "DOM_NUM"
                    .FieldType = eFieldType.E_TEXT_FIELD
                    .isMandatory = False
                    .Length = 200
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 8
                    .Hide = False
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 102
                    .Coord_Y = 378
                    .Description = "City"
                    .Documentation = "User Address City"
                    .FieldName = "City"
                    .FieldType = eFieldType.E_TEXT_FIELD
                    .isMandatory = False
                    .Length = 200
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 56
                    .Hide = True
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 500
                    .Coord_Y = 125
                    .Description = "County"
                    .Documentation = "User Address County"
                    .FieldName = "District"
                    .FieldType = eFieldType.E_TEXT_FIELD
                    .isMandatory = False
                    .Length = 200
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .Hide = True
                    .TabIndex = 60
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Locality"
                    .Documentation = "User address locality"
                    .FieldName = "Locality"
                    .FieldType = eFieldType.E_OTHER
                    .isMandatory = False
                    .Length = 0
                    ' "Locality", "DOM_ZIP" and "Loc" all name the same help, ZIPCODES_HELP.
                    .Letter = "ZIPCODES_HELP"
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 56
                    .Hide = True
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "ZIP Code"
                    .Documentation = "User Address ZIP Code"
                    .FieldName = "DOM_ZIP"
                    .FieldType = eFieldType.E_OTHER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "ZIPCODES_HELP"
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 60
                    .Hide = True
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "Municipality"
                    .Documentation = "User Address Municipality"
                    .FieldName = "Municipality"
                    .FieldType = eFieldType.E_TEXT_FIELD
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 60
                    .Hide = True
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 0
                    .Coord_Y = 216
                    .Description = "State"
                    .Documentation = "Certificate Organization Addess Location"
                    .FieldName = "State"
                    .FieldType = eFieldType.E_TEXT_FIELD
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 9
                    .Hide = False
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 0
                    .Coord_Y = 281
                    .Description = "Notes"
                    .Documentation = "Provide extra information"
                    .FieldName = "Notes"
                    .FieldType = eFieldType.E_TEXT_FIELD
                    .isMandatory = False
                    .Length = 500
                    ' The only field with MultiLine set, and one of two with the longest Length,
                    ' 500.
                    .MultiLine = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 13
                    .Hide = False
                End With
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 305
                    .Description = "Country"
                    .Documentation = "User Address Country"
                    .FieldName = "Loc"
                    .FieldType = eFieldType.E_OTHER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "ZIPCODES_HELP"
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                    .TabIndex = 60
                    .Hide = True
                End With
                oCollection.Add(oField)

                Return oCollection
            Catch ex As Exception
                Dim msg As String
                msg = String.Format("Error creating User Template. See Details:" & vbNewLine & "{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Describes the contacts book for creation. It builds the book's metadata with both folio
        ''' counters at 1, Status 0 and IsInternalBook True, and a BookStructure template built from
        ''' EndUserFieldCollection. Both are handed, with the assembly name and this method's own
        ''' name, to CLS_BookStructure. Failures come back as a wrapped message.
        ''' </summary>
        Public Function GetEndUserBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim methodName As String = "GetEndUserBookStructure"
            Try
                Dim Temp2 As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With Temp2
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' LastUser is read from shared global state at call time, so that login must
                    ' be available before this runs.
                    .LastUser = Procnasa.Global.gUsuario.Login
                    .Name = "eEndUser"
                    .HeaderTableName = "eEndUser"
                    .Description = "eook End User for Magnetic Records"
                    .Status = 0
                    .IsInternalBook = True
                End With

                Dim t As New CLS_Template
                With t
                    .Description = "eEndUser"
                    ' Calls the shared builder, so each structure gets a newly built field
                    ' collection.
                    .Fields = EndUserFieldCollection()
                    .Version = TemplateVersion
                    .TemplateType = CoreFoundation.eBook.EntityObjects.CLS_TemplateInfo.eType.BookStructure
                End With
                ' methodName holds this method's own name as text; keep it matching if the method
                ' is renamed.
                Return New CLS_BookStructure(AssemblyName, Temp2, methodName, t)
            Catch ex As Exception
                Dim msg As String
                msg = String.Format("Error getting Client Book Structure. See details: " & vbNewLine &
                                    "{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' UserExists, UserIsValid and EmailExists call this with a contact that has only UserName
        ''' or only Email set, and treat any returned match as a hit.
        ''' </summary>
        Public Function FindBy(ByVal User As CLS_ContactUserInfo) As List(Of CLS_ContactUserInfo)
            Return oClientDAL.FindBy(User)
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return oClientDAL.GetSimpleHelpTable()
        End Function

        Public Function GetReport(ByVal User As String, ByVal Name As String, ByVal Company As String) As DataTable
            Return oClientDAL.GetReport(User, Name, Company)
        End Function

        ''' <summary>
        ''' Returns True when the DAL returns at least one contact with that user name. When none is
        ''' found, execution reaches the end of the function and it returns the Boolean default,
        ''' False. A null or empty name throws and comes back wrapped as "Error checking if UserName
        ''' exists".
        ''' </summary>
        Public Function UserExists(ByVal UserName As String) As Boolean
            Try
                If Not String.IsNullOrEmpty(UserName) Then
                    Dim u As CLS_ContactUserInfo = New CLS_ContactUserInfo
                    u.UserName = UserName
                    Dim lstUser As List(Of CLS_ContactUserInfo) = oClientDAL.FindBy(u)
                    If lstUser IsNot Nothing AndAlso lstUser.Count > 0 Then
                        Return True
                    End If
                Else
                    Throw New Exception("Invalid paramaters")
                End If
            Catch ex As Exception
                Dim msg As String
                msg = "Error checking if UserName exists. See details:" & vbNewLine & ex.Message
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Same test on Email, but without a Try block, so an empty argument or a DAL error reaches
        ''' the caller unwrapped. A null list or a count of zero gives False.
        ''' </summary>
        Public Function EmailExists(ByVal Email As String) As Boolean
            If Not String.IsNullOrEmpty(Email) Then
                Dim u As List(Of CLS_ContactUserInfo) = oClientDAL.FindBy(New CLS_ContactUserInfo With {.Email = Email})
                Return u IsNot Nothing AndAlso u.Count > 0

            Else
                Throw New Exception("Invalid paramaters")
            End If
        End Function

        ''' <summary>
        ''' The name must be 7 to 14 characters long (strictly between 6 and 15) and must already
        ''' exist. For example, "abc" (3 characters) returns False without querying, while
        ''' "jsmith01" (8 characters) returns True only if the DAL finds it. Errors are wrapped with
        ''' the same text as UserExists.
        ''' </summary>
        Public Function UserIsValid(ByVal UserName As String) As Boolean
            Try
                If Not String.IsNullOrEmpty(UserName) Then
                    If UserName.Length > 6 AndAlso UserName.Length < 15 Then

                        Dim u As CLS_ContactUserInfo = New CLS_ContactUserInfo
                        u.UserName = UserName
                        Dim lst As List(Of CLS_ContactUserInfo) = oClientDAL.FindBy(u)
                        If lst IsNot Nothing AndAlso lst.Count > 0 Then
                            Return True
                        End If
                    End If
                Else
                    Throw New Exception("Invalid paramaters")
                End If
            Catch ex As Exception
                Dim msg As String
                msg = "Error checking if UserName exists. See details:" & vbNewLine & ex.Message
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Checks length only: 9 to 14 characters pass. For example, "secret12" (8 characters)
        ''' returns False, "secret123" (9) returns True, and any 15-character password returns
        ''' False. Null or empty throws and is wrapped with the "Error checking username" text.
        ''' </summary>
        Public Shared Function PasswordIsValid(ByVal Password As String) As Boolean
            Try
                If Not String.IsNullOrEmpty(Password) Then
                    If Password.Length > 8 AndAlso Password.Length < 15 Then
                        Return True
                    End If
                Else
                    Throw New Exception("Invalid paramaters")
                End If
            Catch ex As Exception
                Dim msg As String
                msg = String.Format("Error checking username. " & vbNewLine & _
                                    "See details: " & vbNewLine & _
                                    "Original Message: {0}" & vbNewLine, ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Creates the welcome template when it is missing or has an Id of 0 or less, saving a
        ''' default under WelcomeEmailTemplateName. An existing template is never overwritten, so
        ''' repeated calls change nothing. Running this before SendWelcomeEmail gives the send a
        ''' template to fill.
        ''' </summary>
        Public Sub VerifyWelcomeUserEmailTemplate()
            Try
                Dim bl As New BusinessLayer.InternalBooks.CLS_EmailTemplate()
                bl.ConnectionString = Me.ConnectionString
                Dim Template As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = bl.GetEmailTemplate(WelcomeEmailTemplateName)
                If Template Is Nothing OrElse Template.Id <= 0 Then
                    Template = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo()
                    With Template
                        .Name = WelcomeEmailTemplateName
                        .DisplayName = "eEndUser new eUser Email"
                        .EmailSender = "no-reply@mail.example"
                        .Subject = "New Lanlavio User"
                        ' The default body uses only two placeholders. SendWelcomeEmail also
                        ' replaces %ClientId%, %ClientFax%, %ClientPassword%, %ClientPhone% and
                        ' %ClientEmailAddress% if an edited body contains them.
                        .Body = "Welcome %ClientName%. Your user account is %ClientUserAccount%."
                    End With
                    bl.Save(Template)
                End If
            Catch ex As Exception
                Dim msg As String
                msg = String.Format("Error verifying Welcome User Template. See details:" & vbNewLine &
                                    "{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the Id of the help record for the contacts book, creating it on the first call.
        ''' The lookup is by the Description "End User Supplier" and takes the first match, so
        ''' changing that text makes the next call insert another record. If the book is not found
        ''' (Id 0 or less), nothing is looked up or inserted and the function returns the Integer
        ''' default, 0.
        ''' </summary>
        Public Shared Function GetOrCreateHelp() As Integer
            Try
                Dim b As New CLS_Book
                Dim EndUserId As Integer = b.GetId(EndUserSupplier.BookName)
                ' Computed before the book check, but used only when a new help is inserted.
                Dim TableName As String = Functions.GetHeaderTableName(EndUserSupplier.BookName)
                If EndUserId > 0 Then
                    Dim dal As New DataLayer.CLS_HELP
                    Dim t As New EntityObjects.CLS_TabEstInfo()
                    t.Description = "End User Supplier"

                    ' Only Description is set at this point, so the search matches on it alone.
                    ' The other properties are filled in afterwards and only matter for the
                    ' insert.
                    Dim Helps As List(Of EntityObjects.CLS_TabEstInfo) = dal.FindBy(t)

                    If Helps IsNot Nothing AndAlso Helps.Count > 0 Then
                        Return Helps(0).Id
                    End If

                    t.Field1 = "User Name"
                    ' The query text places the book's numeric id inside the brackets. Field1 and
                    ' Header1 both label the user-name column it selects.
                    t.Code = String.Format("SELECT DISTINCT(UserName) FROM [{0}] ORDER BY 2", EndUserId.ToString())
                    t.Header1 = "User Name"
                    t.TableName = TableName

                    ' Returns the DAL's insert result, which VerifyHelpinFields stores as the
                    ' field's HelpId.
                    Return dal.Insert(t)
                End If
            Catch ex As Exception
                Dim msg As String
                msg = String.Format("Error getting or creating End User help." & vbNewLine &
                                       "See details: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        ''' <summary>
        ''' Returns the shared BookName constant. VerifyHelpinFields loads the book through this
        ''' property.
        ''' </summary>
        Public Overrides ReadOnly Property Book_Name As String
            Get
                Return BookName
            End Get
        End Property

        ''' <summary>
        ''' Attaches the user-name help to the "User Name" field of this book's template. It gets or
        ''' creates the help, loads the book by Book_Name, then finds the field by FieldName,
        ''' section and the book's TemplateId. The field is saved only when its HelpId is still 0,
        ''' so an existing help is kept and repeated calls change nothing. A book that cannot be
        ''' loaded makes Book.TemplateId fail, which is reported through the wrapped message.
        ''' </summary>
        Public Overrides Sub VerifyHelpinFields()
            Try
                Dim HelpId As Integer = GetOrCreateHelp()
                Dim oB As New CLS_Book
                Dim Book As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = oB.GetBook(Me.Book_Name)
                Dim oField As New CLS_Template_Fields
                oField.FieldName = "User Name"
                oField.SectionType = CLS_Template_Fields.eSectionType.E_CONTACT
                oField.TemplateId = Book.TemplateId
                Dim Fields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(oField)
                If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                    ' When several fields match, only the first one is checked and updated.
                    oField = Fields(0)
                    If oField.HelpId = 0 Then
                        oField.HelpId = HelpId
                        oField.Save()
                    End If
                End If
            Catch ex As Exception
                Dim msg As String
                msg = String.Format("Error verifying help in End User fields. See details:" & vbNewLine &
                                       "{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

    End Class
End Namespace
