Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.EVRERA.[GLOBAL]
Namespace eBook.BusinessLayer.DefaultBooks
''' <summary>
''' Business object for the end-user book: it passes contact reads and writes to a CLS_EndUserDAL
''' instance, checks user input, sends the welcome email, and builds the book's field layout and its
''' help link. Every wrapped method writes its error text to the console and throws a new Exception
''' carrying only that text, so callers get neither the original exception type nor its stack trace.
''' </summary>
Public Class EndUser : Inherits CLS_BaseDefaultBook

#Region "Properties"
    Public Const BookName As String = "eEndUser"
    Protected Const WelcomeEmailTemplateName As String = "Publecom_WelcomeUser"
    ''' <summary>
    ''' Every data call in this class goes through this one instance, so the connection string set
    ''' through ConnectionString applies to all of them.
    ''' </summary>
    Private dataLayer As New CLS_EndUserDAL
    Public Const TemplateVersion As String = "4.2.7.2"

    Public Sub New()
        Me.dataLayer = New CLS_EndUserDAL
    End Sub

    ''' <summary>
    ''' Shadows the base property, so the value is read and written only when the caller holds an
    ''' EndUser reference. Setting it through a CLS_BaseDefaultBook reference does not reach
    ''' dataLayer. SendWelcomeEmail and VerifyWelcomeUserEmailTemplate copy this value into their
    ''' CLS_EmailTemplate, so set it before calling them.
    ''' </summary>
    Public Shadows Property ConnectionString() As String
        Get
            Return dataLayer.ConnectionString
        End Get
        Set(value As String)
            dataLayer.ConnectionString = value
        End Set
    End Property
#End Region


#Region "ORM"

    ''' <summary>
    ''' The Integer and String overloads differ only by parameter type, so an Integer id and a user
    ''' name reach different lookups in the data layer.
    ''' </summary>
    Public Function GetContactInfo(ByVal Id As Integer) As CLS_ContactUserInfo
        Return Me.dataLayer.GetContactInfo(Id)
    End Function
    Public Function GetContactInfo(ByVal UserName As String) As CLS_ContactUserInfo
        Return Me.dataLayer.GetContactInfo(UserName)
    End Function
    Public Function GetContactsList() As List(Of CLS_ContactUserInfo)
        Return Me.dataLayer.GetContactsList()
    End Function
    ''' <summary>
    ''' The user name and password are passed to the data layer unchanged; how they are matched is
    ''' decided there.
    ''' </summary>
    Public Function GetContactInfo(ByVal UserName As String, ByVal Password As String) As CLS_ContactUserInfo
        Return Me.dataLayer.GetContactInfo(UserName, Password)
    End Function

    Public Function GetContactInfoByClaveCliente(ByVal ClaveCliente As Integer) As CLS_ContactUserInfo
        Return Me.dataLayer.GetContactInfoByClaveCliente(ClaveCliente)
    End Function

    ''' <summary>
    ''' This overload filters by directory code and book id; the parameterless GetSimpleHelpTable
    ''' further down takes no filter.
    ''' </summary>
    Public Function GetSimpleHelpTable(ByVal DirectoryCode As String, ByVal BookId As Integer) As DataTable
        Return Me.dataLayer.GetSimpleHelpTable(DirectoryCode, BookId)
    End Function

    ''' <summary>
    ''' Returns whatever the data layer's Insert or Update returns. Callers should not assume it is
    ''' the new id in the Update case.
    ''' </summary>
    Public Function Save(ByVal Contact As CLS_ContactUserInfo) As Integer
        Try
            If Not Contact Is Nothing Then
                ' An Id of 0 marks a contact that has not been stored yet. Any other value,
                ' including a negative one, is sent to Update.
                If Contact.Id = 0 Then
                    Return Me.dataLayer.Insert(Contact)
                Else
                    Return Me.dataLayer.Update(Contact)
                End If
            Else
                ' The null-contact exception is thrown inside the Try, so the Catch below catches
                ' it and wraps it like any data-layer failure.
                Throw New Exception(p.a(1344425588))
            End If
        Catch ex As Exception
            ' The caught message is inserted into a format string. The caller sees one combined
            ' text, and nothing of the original exception remains.
            Dim ErrMessage As String = String.Format(p.a(1344491169), ex.Message)
            Console.WriteLine(ErrMessage)
            Throw New Exception(ErrMessage)
        End Try
    End Function

    ''' <summary>
    ''' Returns True or throws; it never returns False. A caller that only tests the Boolean will
    ''' miss the failure path, so wrap the call in a handler.
    ''' </summary>
    Public Function UserConfigurationIsValid(ByVal Contact As CLS_ContactUserInfo) As Boolean
        Try
            With Contact
                ' Fields are checked in the fixed order Email, Name, Password, UserName, and only
                ' the first empty one is reported. For example, a contact with empty Name and
                ' Password is rejected only for Name. A null Contact fails on reading .Email and
                ' also ends up in the Catch.
                If String.IsNullOrEmpty(.Email) Then
                    Throw New Exception(p.a(1344491145))
                ElseIf String.IsNullOrEmpty(.Name) Then
                    Throw New Exception(p.a(1344491083))
                ElseIf String.IsNullOrEmpty(.Password) Then
                    Throw New Exception(p.a(1344491018))
                ElseIf String.IsNullOrEmpty(.UserName) Then
                    Throw New Exception(p.a(1344491467))
                End If
            End With
            ' Reached only when none of the four strings is null or empty. Whitespace-only values
            ' pass, because IsNullOrEmpty does not trim.
            Return True
        Catch ex As Exception
            ' Here the message is built by concatenation instead of String.Format, so a prefix is
            ' followed directly by the inner message.
            Dim ErrMessage As String = p.a(1344491393) & ex.Message
            Console.WriteLine(ErrMessage)
            Throw New Exception(ErrMessage)
        End Try
    End Function

    ''' <summary>
    ''' Fills the stored welcome template with the contact's data and mails it to that contact
    ''' alone. A null contact throws, but an empty email, or a template that cannot be found, ends
    ''' the method silently with nothing sent.
    ''' </summary>
    Public Overridable Sub SendWelcomeEmail(ByVal Contact As CLS_ContactUserInfo)
        Try
            ' Only a null contact is treated as an error; the email check just below skips sending
            ' without raising anything.
            If Not Contact Is Nothing Then
                If Not String.IsNullOrEmpty(Contact.Email) Then
                    Dim EmailTemlate As New CLS_EmailTemplate
                    EmailTemlate.ConnectionString = Me.ConnectionString
                    ' The template is looked up by the same name key that
                    ' VerifyWelcomeUserEmailTemplate uses when it creates one. Calling that method
                    ' first ensures this lookup can succeed.
                    Dim EmailTemplateInfo As CLS_EmailTemplateInfo = EmailTemlate.GetEmailTemplate(p.a(1344491378))
                    If Not EmailTemplateInfo Is Nothing Then
                        ' The replacements run one after another over the whole body. If a value
                        ' inserted by an earlier step contains a later placeholder, that text is
                        ' replaced too. Each call uses the VB Replace function, which matches text
                        ' exactly.
                        EmailTemplateInfo.Body = Replace(EmailTemplateInfo.Body, p.a(1344491353), Contact.ClientId)
                        EmailTemplateInfo.Body = Replace(EmailTemplateInfo.Body, p.a(1344491310), Contact.Fax)
                        EmailTemplateInfo.Body = Replace(EmailTemplateInfo.Body, p.a(1344491323), Contact.Name)
                        EmailTemplateInfo.Body = Replace(EmailTemplateInfo.Body, p.a(1344491317), Contact.Password)
                        EmailTemplateInfo.Body = Replace(EmailTemplateInfo.Body, p.a(1344491271), Contact.Telephone)
                        EmailTemplateInfo.Body = Replace(EmailTemplateInfo.Body, p.a(1344489706), Contact.UserName)
                        EmailTemplateInfo.Body = Replace(EmailTemplateInfo.Body, p.a(1344489720), Contact.Email)
                        ' The recipient list always holds exactly one address, the contact's own
                        ' email.
                        Dim ListOfEmailRecipients As New List(Of String)
                        ListOfEmailRecipients.Add(Contact.Email)
                        EmailTemlate.SendEmail(EmailTemplateInfo, ListOfEmailRecipients)
                    End If
                End If
                Contact = Nothing
            Else
                Throw New Exception(p.a(1344425588))
            End If
        Catch ex As Exception
            Dim ErrMessage As String = p.a(1344489632) & ex.Message
            Console.WriteLine(ErrMessage)
            Throw New Exception(ErrMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the single-argument overload. The only difference is that GeneralConfig is
    ''' passed on to SendEmail.
    ''' </summary>
    Public Overridable Sub SendWelcomeEmail(ByVal Contact As CLS_ContactUserInfo,
                                            ByVal GeneralConfig As CLS_WelraviaConfigurationInfo)
        Try
            If Not Contact Is Nothing Then
                If Not String.IsNullOrEmpty(Contact.Email) Then
                    Dim EmailTemlate As New CLS_EmailTemplate
                    EmailTemlate.ConnectionString = Me.ConnectionString
                    Dim EmailTemplateInfo As CLS_EmailTemplateInfo = EmailTemlate.GetEmailTemplate(p.a(1344491378))
                    If Not EmailTemplateInfo Is Nothing Then
                        EmailTemplateInfo.Body = Replace(EmailTemplateInfo.Body, p.a(1344491353), Contact.ClientId)
                        EmailTemplateInfo.Body = Replace(EmailTemplateInfo.Body, p.a(1344491310), Contact.Fax)
                        EmailTemplateInfo.Body = Replace(EmailTemplateInfo.Body, p.a(1344491323), Contact.Name)
                        EmailTemplateInfo.Body = Replace(EmailTemplateInfo.Body, p.a(1344491317), Contact.Password)
                        EmailTemplateInfo.Body = Replace(EmailTemplateInfo.Body, p.a(1344491271), Contact.Telephone)
                        EmailTemplateInfo.Body = Replace(EmailTemplateInfo.Body, p.a(1344489706), Contact.UserName)
                        EmailTemplateInfo.Body = Replace(EmailTemplateInfo.Body, p.a(1344489720), Contact.Email)
                        Dim ListOfEmailRecipients As New List(Of String)
                        ListOfEmailRecipients.Add(Contact.Email)
                        ' Passing GeneralConfig is the one point where this overload differs from
                        ' the other. What SendEmail does with it is decided inside
                        ' CLS_EmailTemplate.
                        EmailTemlate.SendEmail(EmailTemplateInfo, ListOfEmailRecipients, GeneralConfig)
                    End If
                End If
                Contact = Nothing
            Else
                Throw New Exception(p.a(1344425588))
            End If
        Catch ex As Exception
            Dim ErrMessage As String = p.a(1344489632) & ex.Message
            Console.WriteLine(ErrMessage)
            Throw New Exception(ErrMessage)
        End Try
    End Sub

    ''' <summary>
    ''' This overload takes a contact id together with a book id; the single-Integer overload above
    ''' takes no book id.
    ''' </summary>
    Public Function GetContactInfo(ByVal ContactId As Integer, ByVal BookId As Integer) As CLS_ContactUserInfo
        Return Me.dataLayer.GetContactInfo(ContactId, BookId)
    End Function
#End Region
    ''' <summary>
    ''' Shared, so it needs no connection or instance. Each call builds a new collection of
    ''' CLS_Template_Fields, and all of them have SectionType "E". The collection keeps the order of
    ''' the Add calls, but TabIndex is set separately. Some values repeat: 2 appears twice, 56 twice
    ''' and 60 four times, so tab order among those fields is not defined by TabIndex alone.
    ''' </summary>
    Public Shared Function EndUserFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim Fields As New CLS_Template_Field_Collection
            ' One variable is reused. After each Add a fresh CLS_Template_Fields is assigned
            ' before the next With block, so the entries already added are not overwritten.
            Dim Field As New CLS_Template_Fields
            With Field
                .Coord_X = 1
                .Coord_Y = 13
                .Description = p.a(1344423688)
                .Documentation = p.a(1344500604)
                ' GetOrCreateHelp sets the help's Field1 from the same key, so renaming this field
                ' must be done in both places.
                .FieldName = p.a(1344422125)
                .FieldType = p.a(1344424361)
                .isMandatory = True
                .Length = 300
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
                .Width = 300
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 237
                .Description = p.a(1344463658)
                .Documentation = p.a(1344500570)
                .FieldName = p.a(1344500490)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 200
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 150
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 5
                .Coord_Y = 5
                .Description = p.a(1344413223)
                .Documentation = p.a(1344500485)
                .FieldName = p.a(1344474349)
                .FieldType = p.a(1344423740)
                .isMandatory = False
                .Length = 15
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 2
                .Hide = True
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 305
                .Coord_Y = 5
                .Description = p.a(1344474364)
                .Documentation = p.a(1344474317)
                .FieldName = p.a(1344413197)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                ' The only field with isPassword set. Its Read_Only and Hide flags are also set to
                ' True.
                .isPassword = True
                .Length = 100
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 4
                .Hide = True
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 5
                .Coord_Y = 45
                .Description = p.a(1344503323)
                .Documentation = p.a(1344474287)
                ' VerifyHelpinFields looks up a field by this same FieldName key and attaches the
                ' help to it. Changing this key without changing that lookup leaves the field with
                ' no help.
                .FieldName = p.a(1344488800)
                .FieldType = p.a(1344421894)
                .isMandatory = False
                ' Length 0 appears on fields that also set Letter and share the FieldType key used
                ' here.
                .Length = 0
                .Letter = p.a(1344421907)
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 16
                .Hide = True
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 36
                .Description = p.a(1344474265)
                .Documentation = p.a(1344474217)
                .FieldName = p.a(1344474186)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .IsEmail = True
                .Length = 400
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 2
                .Width = 250
                .Hide = False
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 58
                .Description = p.a(1344463477)
                .Documentation = p.a(1344474183)
                .FieldName = p.a(1344474167)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .IsEmail = True
                .Length = 400
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 3
                .Width = 112
                .Hide = False
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 103
                .Description = p.a(1344442684)
                .Documentation = p.a(1344474118)
                .FieldName = p.a(1344474568)
                .FieldType = p.a(1344421894)
                .isMandatory = False
                .IsEmail = True
                .Length = 0
                .Letter = p.a(1344422762)
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
                .Hide = False
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 82
                .Description = p.a(1344474587)
                .Documentation = p.a(1344474580)
                .FieldName = p.a(1344474503)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .IsEmail = True
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
                .Hide = False
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 500
                .Coord_Y = 85
                .Description = p.a(1344463447)
                .Documentation = p.a(1344474514)
                .FieldName = p.a(1344474459)
                .FieldType = p.a(1344421894)
                .isMandatory = False
                .IsEmail = True
                .Length = 100
                .Letter = p.a(1344410276)
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 36
                .Hide = True
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 261
                .Description = p.a(1344450277)
                .Documentation = p.a(1344474453)
                .FieldName = p.a(1344467195)
                .FieldType = p.a(1344424361)
                .isMandatory = True
                .IsEmail = True
                .Length = 500
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 11
                .Width = 350
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 125
                .Description = p.a(1344474381)
                .Documentation = p.a(1344474396)
                .FieldName = p.a(1344474872)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 200
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 6
                .Width = 112
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 147
                .Description = p.a(1344463382)
                .Documentation = p.a(1344474396)
                .FieldName = p.a(1344474824)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 200
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 7
                .Hide = False
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 170
                .Description = p.a(1344474841)
                .Documentation = p.a(1344474793)
                .FieldName = p.a(1344474756)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 200
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
                .Hide = False
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 102
                .Coord_Y = 378
                .Description = p.a(1344449947)
                .Documentation = p.a(1344474772)
                ' Description and FieldName come from the same key, so the label and the field
                ' name change together.
                .FieldName = p.a(1344449947)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 200
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 56
                .Hide = True
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 500
                .Coord_Y = 125
                .Description = p.a(1344474751)
                .Documentation = p.a(1344474691)
                .FieldName = p.a(1344474661)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 200
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .Hide = True
                .TabIndex = 60
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 5
                .Coord_Y = 145
                .Description = p.a(1344501762)
                .Documentation = p.a(1344474632)
                .FieldName = p.a(1344502216)
                .FieldType = p.a(1344421894)
                .isMandatory = False
                .Length = 0
                .Letter = p.a(1344410198)
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 56
                .Hide = True
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 5
                .Coord_Y = 145
                .Description = p.a(1344474647)
                .Documentation = p.a(1344475135)
                .FieldName = p.a(1344475022)
                .FieldType = p.a(1344421894)
                .isMandatory = False
                .Length = 50
                .Letter = p.a(1344410572)
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 60
                .Hide = True
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 5
                .Coord_Y = 165
                .Description = p.a(1344475037)
                .Documentation = p.a(1344475000)
                .FieldName = p.a(1344474915)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 60
                .Hide = True
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 216
                .Description = p.a(1344474935)
                .Documentation = p.a(1344474904)
                ' This FieldName uses the same key as the Description of the field at Coord_Y 45.
                .FieldName = p.a(1344503323)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 9
                .Hide = False
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 281
                .Description = p.a(1344473295)
                .Documentation = p.a(1344473307)
                .FieldName = p.a(1344473295)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 500
                ' The only field marked MultiLine.
                .MultiLine = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 13
                .Hide = False
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 5
                .Coord_Y = 305
                .Description = p.a(1344473276)
                .Documentation = p.a(1344473218)
                .FieldName = p.a(1344473214)
                .FieldType = p.a(1344421894)
                .isMandatory = False
                .Length = 50
                .Letter = p.a(1344410572)
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 60
                .Hide = True
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 200
                .Coord_Y = 0
                .Description = p.a(1344501974)
                .Documentation = p.a(1344473166)
                .FieldName = p.a(1344501974)
                .FieldType = p.a(1344423740)
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 65
                .Hide = True
            End With
            Fields.Add(Field)
            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 200
                .Coord_Y = 25
                .Description = p.a(1344473129)
                .Documentation = p.a(1344473142)
                .FieldName = p.a(1344473109)
                .FieldType = p.a(1344438349)
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 70
                .Hide = True
            End With
            Fields.Add(Field)
            ' Reached only after all entries have been added; any exception on the way replaces
            ' the result with a wrapped exception.
            Return Fields
        Catch ex As Exception
            Dim ErrMessage As String = String.Format(p.a(1344489601), ex.Message)
            Console.WriteLine(ErrMessage)
            Throw New Exception(ErrMessage)
        End Try
    End Function
    ''' <summary>
    ''' Builds the book definition in memory and hands it to the CLS_BookStructure constructor. The
    ''' field list comes from EndUserFieldCollection, so a failure there shows up here wrapped
    ''' twice, once by each Catch.
    ''' </summary>
    Public Function GetEndUserBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim ProcessTemplate As CLS_Template
            Dim BookIdentity As String = p.a(1344489599)
            Dim BookInfo As New CLS_BookInfo
            With BookInfo
                ' Both folio counters start at 1, so a new book begins numbering with folio 1.
                .ActualFolio = 1
                .InitialFolio = 1
                ' LastUser is read from the global gUsuario, so it must already be set when this
                ' method runs.
                .LastUser = gUsuario.Login
                ' Name and HeaderTableName share one key. Book_Name, GetOrCreateHelp and
                ' VerifyHelpinFields use that same key to find the stored book, so they must stay
                ' in step.
                .Name = p.a(1344503546)
                .HeaderTableName = p.a(1344503546)
                .DetailTableName = p.a(1344473599)
                .Description = p.a(1344503295)
                .Status = CLS_BookInfo.eStatus.Active
                .IsInternalBook = True
            End With
            ProcessTemplate = New CLS_Template
            With ProcessTemplate
                .Description = p.a(1344503546)
                ' EndUserFieldCollection is called anew here, so each structure gets its own field
                ' objects.
                .Fields = EndUserFieldCollection()
                .Version = p.a(1344444837)
                .TemplateType = CLS_TemplateInfo.eType.User
            End With
            Return New CLS_BookStructure(AssemblyName, BookInfo, BookIdentity, ProcessTemplate)
        Catch ex As Exception
            Dim ErrMessage As String = String.Format(p.a(1344489931), ex.Message)
            Console.WriteLine(ErrMessage)
            Throw New Exception(ErrMessage)
        End Try
    End Function
    ''' <summary>
    ''' Searches by example: the data layer receives the whole CLS_ContactUserInfo, and the
    ''' properties set on it act as the filter.
    ''' </summary>
    Public Function FindBy(ByVal User As CLS_ContactUserInfo) As List(Of CLS_ContactUserInfo)
        Return Me.dataLayer.FindBy(User)
    End Function
    Public Function GetSimpleHelpTable() As DataTable
        Return Me.dataLayer.GetSimpleHelpTable()
    End Function

    Public Function GetReport(ByVal User As String, ByVal Name As String, ByVal Company As String) As DataTable
        Return Me.dataLayer.GetReport(User, Name, Company)
    End Function
    ''' <summary>
    ''' Builds a search example that sets only UserName. Returns True when at least one contact
    ''' matches, and False when the result is Nothing or empty. A null or empty name throws, and
    ''' that exception is wrapped by the Catch.
    ''' </summary>
    Public Function UserExists(ByVal UserName As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(UserName) Then
                Dim ContactUser As List(Of CLS_ContactUserInfo) = Me.dataLayer.FindBy(New CLS_ContactUserInfo With {.UserName = UserName})
                Return (Not ContactUser Is Nothing AndAlso ContactUser.Count > 0)
            Else
                Throw New Exception(p.a(1344489894))
            End If
        Catch ex As Exception
            Dim ErrMessage As String = p.a(1344489887) & ex.Message
            Console.WriteLine(ErrMessage)
            Throw New Exception(ErrMessage)
        End Try
    End Function
    ''' <summary>
    ''' Same approach as UserExists, but with Email as the only filter. There is no Try here, so
    ''' exceptions, including the one for an empty email, reach the caller unwrapped.
    ''' </summary>
    Public Function EmailExists(ByVal Email As String) As Boolean
        If Not String.IsNullOrEmpty(Email) Then
            Dim ContactUser As List(Of CLS_ContactUserInfo) = Me.dataLayer.FindBy(New CLS_ContactUserInfo With {.Email = Email})
            Return Not ContactUser Is Nothing AndAlso ContactUser.Count > 0
        Else
            Throw New Exception(p.a(1344489894))
        End If
    End Function
    ''' <summary>
    ''' Returns True only when the name length is between 7 and 14 and a stored contact has that
    ''' name. For example, "jdoe" (4 characters) returns False without a query. "juanperez" (9
    ''' characters) is queried and returns True only if a match exists. Every other path falls off
    ''' the end and returns the default, False.
    ''' </summary>
    Public Function UserIsValid(ByVal UserName As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(UserName) Then
                ' Both bounds are strict, so 7 to 14 characters pass. A 6- or 15-character name
                ' skips the query and returns False.
                If UserName.Length > 6 AndAlso UserName.Length < 15 Then
                    Dim ContactUser As List(Of CLS_ContactUserInfo)
                    ContactUser = Me.dataLayer.FindBy(New CLS_ContactUserInfo With {.UserName = UserName})
                    If Not ContactUser Is Nothing AndAlso ContactUser.Count > 0 Then
                        Return True
                    End If
                End If
            Else
                Throw New Exception(p.a(1344489894))
            End If
        Catch ex As Exception
            Dim ErrMessage As String = p.a(1344489887) & ex.Message
            Console.WriteLine(ErrMessage)
            Throw New Exception(ErrMessage)
        End Try
    End Function
    ''' <summary>
    ''' Shared, so it can be called without an instance. It checks only length: 9 to 14 characters
    ''' return True. An 8-character password such as "abcdefgh" returns False, as does a
    ''' 15-character one. Null or empty throws, wrapped by the Catch.
    ''' </summary>
    Public Shared Function PasswordIsValid(ByVal Password As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(Password) Then
                ' No character-class rules apply; any content of valid length is accepted.
                If Password.Length > 8 AndAlso Password.Length < 15 Then
                    Return True
                End If
            Else
                Throw New Exception(p.a(1344489894))
            End If
        Catch ex As Exception
            Dim ErrMessage As String = String.Format(p.a(1344489850), ex.Message)
            Console.WriteLine(ErrMessage)
            Throw New Exception(ErrMessage)
        End Try
    End Function

    ''' <summary>
    ''' Creates the welcome template only when it is missing, so repeated calls leave an existing
    ''' template untouched. It uses the same name key that both SendWelcomeEmail overloads look up.
    ''' </summary>
    Public Sub VerifyWelcomeUserEmailTemplate()
        Try
            Dim EmailTemplate As New CLS_EmailTemplate
            EmailTemplate.ConnectionString = Me.ConnectionString
            Dim SavedEmailTemplateInfo As CLS_EmailTemplateInfo
            SavedEmailTemplateInfo = EmailTemplate.GetEmailTemplate(p.a(1344491378))
            ' A returned object with an Id of 0 or less counts as not stored, so a new template is
            ' created and saved in place of it.
            If SavedEmailTemplateInfo Is Nothing OrElse SavedEmailTemplateInfo.Id <= 0 Then
                SavedEmailTemplateInfo = New CLS_EmailTemplateInfo
                With SavedEmailTemplateInfo
                    .Name = p.a(1344491378)
                    .DisplayName = p.a(1344489817)
                    .EmailSender = p.a(1344489774)
                    .Subject = p.a(1344489780)
                    .Body = p.a(1344489747)
                End With
                ' The Save call is reached only when the lookup found no stored template.
                EmailTemplate.Save(SavedEmailTemplateInfo)
            End If
        Catch ex As Exception
            Dim ErrMessage As String = String.Format(p.a(1344488955), ex.Message)
            Console.WriteLine(ErrMessage)
            Throw New Exception(ErrMessage)
        End Try
    End Sub
    ''' <summary>
    ''' Shared, and returns 0 when the book cannot be found, because HelpId is never assigned in
    ''' that case. It creates CLS_Book and CLS_HELP directly and does not take this instance's
    ''' ConnectionString.
    ''' </summary>
    Public Shared Function GetOrCreateHelp() As Integer
        Try
            Dim cBook As New CLS_Book
            Dim cHelp As CLS_HELP
            Dim cTab As CLS_TabEstInfo
            Dim ListTab As List(Of CLS_TabEstInfo)
            ' The book id is resolved by name with the same key used for Book_Name, and the header
            ' table name with that key as well.
            Dim BookId As Integer = cBook.GetId(p.a(1344503546))
            Dim BookTable As String = eBOOK.DataLayer.Functions.GetHeaderTableName(p.a(1344503546))
            Dim HelpId As Integer
            ' When the book is not registered, BookId is 0 or less, and the method skips both the
            ' search and the creation.
            If BookId > 0 Then
                cHelp = New CLS_HELP
                cTab = New CLS_TabEstInfo
                cTab.Description = p.a(1344488873)
                ' The search uses the help description alone. When several helps match, the first
                ' one returned is reused.
                ListTab = cHelp.FindBy(cTab)
                If Not ListTab Is Nothing AndAlso ListTab.Count > 0 Then
                    HelpId = ListTab(0).Id
                Else
                    ' Field1, Code, Header1 and TableName are set only on this creation path. A
                    ' help found by the search above is reused as stored.
                    cTab.Field1 = p.a(1344422125)
                    ' The book id is inserted into a format string to build the code. For example,
                    ' a BookId of 12 puts "12" wherever the format places its {0}.
                    cTab.Code = String.Format(p.a(1344428577), BookId.ToString)
                    cTab.Header1 = p.a(1344488882)
                    cTab.TableName = BookTable
                    ' Returns whatever CLS_HELP.Save gives back; that value is taken as the new
                    ' help id.
                    HelpId = cHelp.Save(cTab)
                End If
            End If
            Return HelpId
        Catch ex As Exception
            Dim ErrMessage As String = String.Format(p.a(1344488845), ex.Message)
            Console.WriteLine(ErrMessage)
            Throw New Exception(ErrMessage)
        End Try
    End Function
    ''' <summary>
    ''' Returns the same key used as Name and HeaderTableName in GetEndUserBookStructure, which
    ''' links the stored book to this class.
    ''' </summary>
    Public Overrides ReadOnly Property Book_Name As String
        Get
            Return p.a(1344503546)
        End Get
    End Property

    ''' <summary>
    ''' Links the book's field (the one defined at Coord_Y 45) to the help returned by
    ''' GetOrCreateHelp. It changes the field only when it has no help yet, so running it again
    ''' keeps any help already assigned.
    ''' </summary>
    Public Overrides Sub VerifyHelpinFields()
        Try
            ' The help is resolved before the book is read, so when the book is missing the help
            ' step returns 0 and nothing new is created.
            Dim HelpId As Integer = GetOrCreateHelp()
            Dim oBook As New CLS_Book
            ' If GetBook returns Nothing, reading BookInfo.TemplateId below throws, and the Catch
            ' wraps that exception.
            Dim BookInfo As CLS_BookInfo = oBook.GetBook(p.a(1344503546))
            Dim FieldResult As CLS_Template_Fields
            Dim ListOfFields As CLS_Template_Field_Collection
            FieldResult = New CLS_Template_Fields
            FieldResult.FieldName = p.a(1344488800)
            FieldResult.SectionType = "E"c
            FieldResult.TemplateId = BookInfo.TemplateId
            ' The search filters by field name, section "E" and the book's template id, so a field
            ' with the same name in another template is not touched.
            ListOfFields = CLS_Template_Fields.FindBy(FieldResult)
            If Not ListOfFields Is Nothing AndAlso ListOfFields.Count > 0 Then
                FieldResult = ListOfFields(0)
                ' Only a field whose HelpId is 0 is updated and saved; a field with any other
                ' HelpId is left unchanged.
                If FieldResult.HelpId = 0 Then
                    FieldResult.HelpId = HelpId
                    FieldResult.Save()
                End If
            End If
        Catch ex As Exception
            Dim ErrMessage As String = String.Format(p.a(1344488819), ex.Message)
            Console.WriteLine(ErrMessage)
            Throw New Exception(ErrMessage)
        End Try
    End Sub
End Class
End Namespace
