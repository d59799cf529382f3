' Describes, in XML-serializable form, the records and completion results that a SOAP client
' exchanges with a license web service, spread over two namespaces. The record classes hold data
' and contain no logic. XmlSerializer maps each public property to an element of the same name and
' each type to the service's XML namespace, so the names and types here must match the service's
' messages. Each CompletedEventArgs class receives the reply of one asynchronous call as an object
' array, together with an error, a cancel flag and user state. Its Result property checks the
' error and cancel state first, then casts element zero to the call's return type.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MinetraLicenseService
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class SetFoliosLicenseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the reply values of the finished call, and only element 0 is ever read. The field
        ''' is hidden from debugger variable windows, so inspection goes through Result, which
        ''' applies the error and cancel checks before it touches the array.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can create these arguments. The exception, cancel
        ''' flag and user state go to AsyncCompletedEventArgs, which exposes them as Error,
        ''' Cancelled and UserState. The array is kept by reference, not copied, so later changes
        ''' its creator makes to it show through Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error when
                ' the call failed, and otherwise an InvalidOperationException when it was
                ' cancelled. It runs before the index, so a failed call reports its own cause
                ' rather than an index or null error from an array that is empty or Nothing.
                Me.RaiseExceptionIfNecessary
                ' CType to String follows VB conversion rules. A Nothing element yields Nothing,
                ' and a boxed non-string value would become its text; for example, a boxed Integer
                ' 5 becomes "5".
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class UnregisterSatelliteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of the UnregisterSatellite call, where element 0 holds the Boolean
        ''' outcome and any later elements are never read.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        ''' <summary>
        ''' Follows the same contract as the other completion classes: it can only be built within
        ''' this assembly, the base class keeps the error, cancel flag and user state, and the reply
        ''' array is stored without copying.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws before the cast when the call failed or was cancelled. A completion
                ' handler that reads Result therefore needs to test Error and Cancelled first, or
                ' wrap the read in a Try block.
                Me.RaiseExceptionIfNecessary
                ' CType of a Nothing element to Boolean gives False instead of throwing, so an
                ' empty reply and an explicit False look the same to the caller. A boxed String
                ' such as "True" would be parsed by VB rules into True.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class UpdateProjectVersionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of UpdateProjectVersion. Result reads element 0 on every access and
        ''' caches nothing, so each read repeats both the state check and the conversion.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Uses the same order as the other completion classes, with the state check first,
                ' so a cancelled update never reaches the cast below.
                Me.RaiseExceptionIfNecessary
                ' Converts element 0 to Boolean. If the element were a boxed Integer, VB maps 0 to
                ' False and any other number to True; for example, 2 gives True.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class VerifyLicenseExpirationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of VerifyLicenseExpiration, whose single value is text. Nothing in
        ''' this class parses that text into a date or a status.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Inside the check, Error takes precedence over Cancelled. A call that both failed
                ' and was cancelled therefore surfaces the wrapped error, not the cancellation.
                Me.RaiseExceptionIfNecessary
                ' Returns the string exactly as stored, so an empty string and Nothing stay
                ' distinct for the caller.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace

Namespace MinetraMxLicenseService
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0")>  _
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Partial Public Class AuthSoapHd
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Defines a SOAP header that carries credentials. When it is serialized, UserName and
        ''' Password become child elements of the header element, qualified by the same namespace as
        ''' the body types, and each property name is used as the element name.
        ''' </summary>
        Private userNameField As String
        
        ''' <summary>
        ''' The password is written as element text exactly as it was set, with only XML escaping
        ''' applied; for example, a "&lt;" in it travels as "&amp;lt;". The class applies no other
        ''' processing to it.
        ''' </summary>
        Private passwordField As String
        
        ''' <summary>
        ''' Acts as the XmlAnyAttribute catch-all. On reading, any attributes of the header element
        ''' that match no member land here, and on writing they are emitted again, so unknown
        ''' attributes survive a read and write round trip. Nothing means there are none.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_ClientInfo
        
        ''' <summary>
        ''' Defines the client record, the reply type of GetLicenseOwner. No property carries an
        ''' element attribute, so each property name is its element name, and renaming one means the
        ''' value is no longer matched in either direction. Value-type members such as this Integer
        ''' have no Specified companion, so they are always written; an unset Id goes out as 0.
        ''' </summary>
        Private idField As Integer
        
        Private codeField As String
        
        Private nameField As String
        
        Private addressField As String
        
        Private emailField As String
        
        ''' <summary>
        ''' Because the class is marked Serializable, runtime formatters copy its private fields.
        ''' This password therefore travels with any such serialization of the object as well as in
        ''' the XML.
        ''' </summary>
        Private passwordField As String
        
        Private commentsField As String
        
        ''' <summary>
        ''' An unset Date holds Date.MinValue, which is midnight on 1 January of year 1, and it is
        ''' written as that value rather than left out.
        ''' </summary>
        Private creationDateField As Date
        
        ''' <summary>
        ''' The Integer default of 0 is sent when the value is unset, so an unset ParentId cannot be
        ''' told apart from a real value of 0.
        ''' </summary>
        Private parentIdField As Integer
        
        ''' <summary>
        ''' XmlSerializer writes enum values as their member names. When reading, element text that
        ''' matches no member name makes the whole deserialization throw an
        ''' InvalidOperationException.
        ''' </summary>
        Private clientTypeField As eClientType
        
        ''' <summary>
        ''' An empty PhoneNumber is written as an empty element and reads back as an empty string,
        ''' which remains distinct from Nothing.
        ''' </summary>
        Private phoneNumberField As String
        
        '''<remarks/>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Address() As String
            Get
                Return Me.addressField
            End Get
            Set
                Me.addressField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Comments() As String
            Get
                Return Me.commentsField
            End Get
            Set
                Me.commentsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ParentId() As Integer
            Get
                Return Me.parentIdField
            End Get
            Set
                Me.parentIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ClientType() As eClientType
            Get
                Return Me.clientTypeField
            End Get
            Set
                Me.clientTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PhoneNumber() As String
            Get
                Return Me.phoneNumberField
            End Get
            Set
                Me.phoneNumberField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_LicenseInfo
        
        ''' <summary>
        ''' Defines the license record, the reply type of CreateDemoLicense and GetLicense. Of its
        ''' fields, four Integers, three Dates, three Booleans and three enums are value types that
        ''' are always written, and the remaining eight are strings. No setter validates or relates
        ''' any value to another.
        ''' </summary>
        Private idField As Integer
        
        ''' <summary>
        ''' SerialKey and LicenseKey are separate strings. Nothing in this class derives one from
        ''' the other or checks that they agree.
        ''' </summary>
        Private serialKeyField As String
        
        Private clientIdField As Integer
        
        Private creationDateField As Date
        
        ''' <summary>
        ''' The expiration date is only stored; nothing here compares it with the current date. The
        ''' Date's Kind decides whether the written value carries a UTC marker, a local offset, or
        ''' neither.
        ''' </summary>
        Private expirationDateField As Date
        
        ''' <summary>
        ''' MaximumProjects and MaximumUsers accept any Integer, including negatives and zero,
        ''' because the setters perform no range check.
        ''' </summary>
        Private maximumProjectsField As Integer
        
        Private maximumUsersField As Integer
        
        ''' <summary>
        ''' Status and LicenseType are enums, so they follow the same rule as the client type: each
        ''' is sent by member name, and an unknown name in a reply makes reading fail.
        ''' </summary>
        Private statusField As eStatus
        
        ''' <summary>
        ''' The verification date is kept as the Date that was set or read, and Date.MinValue means
        ''' it was unset or missing.
        ''' </summary>
        Private verificationDateField As Date
        
        Private licenseTypeField As eType
        
        Private licenseKeyField As String
        
        ''' <summary>
        ''' A missing HasNeverBeenUsed element leaves the field at False after reading, which is
        ''' indistinguishable from an explicit false.
        ''' </summary>
        Private hasNeverBeenUsedField As Boolean
        
        Private securityCodeField As String
        
        Private emailField As String
        
        Private secretQuestionField As String
        
        ''' <summary>
        ''' The secret question and answer are plain strings like the other members. This class has
        ''' no comparison or checking logic for them.
        ''' </summary>
        Private secretAnswerField As String
        
        ''' <summary>
        ''' IsLibrary and LibraryName are independent; setting one neither sets nor clears the
        ''' other.
        ''' </summary>
        Private isLibraryField As Boolean
        
        Private libraryNameField As String
        
        Private commentField As String
        
        Private isMasterField As Boolean
        
        ''' <summary>
        ''' This uses the same eClientType as the client record. The client type can therefore
        ''' arrive in two places, and nothing here keeps the two values in step.
        ''' </summary>
        Private clientTypeField As eClientType
        
        '''<remarks/>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
                Me.serialKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ClientId() As Integer
            Get
                Return Me.clientIdField
            End Get
            Set
                Me.clientIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExpirationDate() As Date
            Get
                Return Me.expirationDateField
            End Get
            Set
                Me.expirationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MaximumProjects() As Integer
            Get
                Return Me.maximumProjectsField
            End Get
            Set
                Me.maximumProjectsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MaximumUsers() As Integer
            Get
                Return Me.maximumUsersField
            End Get
            Set
                Me.maximumUsersField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Status() As eStatus
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property VerificationDate() As Date
            Get
                Return Me.verificationDateField
            End Get
            Set
                Me.verificationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LicenseType() As eType
            Get
                Return Me.licenseTypeField
            End Get
            Set
                Me.licenseTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LicenseKey() As String
            Get
                Return Me.licenseKeyField
            End Get
            Set
                Me.licenseKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property HasNeverBeenUsed() As Boolean
            Get
                Return Me.hasNeverBeenUsedField
            End Get
            Set
                Me.hasNeverBeenUsedField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SecurityCode() As String
            Get
                Return Me.securityCodeField
            End Get
            Set
                Me.securityCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SecretQuestion() As String
            Get
                Return Me.secretQuestionField
            End Get
            Set
                Me.secretQuestionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SecretAnswer() As String
            Get
                Return Me.secretAnswerField
            End Get
            Set
                Me.secretAnswerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsLibrary() As Boolean
            Get
                Return Me.isLibraryField
            End Get
            Set
                Me.isLibraryField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LibraryName() As String
            Get
                Return Me.libraryNameField
            End Get
            Set
                Me.libraryNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsMaster() As Boolean
            Get
                Return Me.isMasterField
            End Get
            Set
                Me.isMasterField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ClientType() As eClientType
            Get
                Return Me.clientTypeField
            End Get
            Set
                Me.clientTypeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_ProjectInfo
        
        ''' <summary>
        ''' Defines the project record, returned singly by GetProjectByCode and GetProject and as an
        ''' array by GetProjects. Like the other records, it is a set of independent properties
        ''' whose names are the XML element names.
        ''' </summary>
        Private idField As Integer
        
        Private clientIdField As Integer
        
        ''' <summary>
        ''' Twelve connection strings follow, with the prefixes Password, Welravia and Ebook each
        ''' paired with Server, Database, User and Password. They are separate members, and none is
        ''' validated, combined or defaulted here.
        ''' </summary>
        Private passwordServerField As String
        
        Private welraviaServerField As String
        
        Private ebookServerField As String
        
        Private passwordDatabaseField As String
        
        ''' <summary>
        ''' The element name on the wire is WelraviaDatabsase, taken from the property as it stands.
        ''' A renamed property would no longer match what the service sends.
        ''' </summary>
        Private welraviaDatabsaseField As String
        
        Private ebookDatabaseField As String
        
        Private passwordUserField As String
        
        Private welraviaUserField As String
        
        Private ebookUserField As String
        
        ''' <summary>
        ''' The three password strings are held and sent as plain element text, exactly as they were
        ''' set.
        ''' </summary>
        Private passwordPasswordField As String
        
        Private welraviaPasswordField As String
        
        Private ebookPasswordField As String
        
        Private configurationNameField As String
        
        ''' <summary>
        ''' As in the other records, an unset creation date is Date.MinValue and is still written.
        ''' </summary>
        Private creationDateField As Date
        
        ''' <summary>
        ''' LicenseId is an Integer, while LicenseObjectId further down is a string. The two are
        ''' separate members, and nothing here links them.
        ''' </summary>
        Private licenseIdField As Integer
        
        Private commentField As String
        
        Private projectCodeField As String
        
        Private libraryCategoryField As Integer
        
        ''' <summary>
        ''' Decimal maps to xs:decimal and keeps exact base-ten values, so a price of 19.99
        ''' round-trips as 19.99. The Double used for SaleQuantity does not guarantee this.
        ''' </summary>
        Private libraryPriceField As Decimal
        
        Private libraryNameField As String
        
        ''' <summary>
        ''' The product version is kept as text and never parsed, so as strings "10.0" and "10.00"
        ''' are different values.
        ''' </summary>
        Private productVersionField As String
        
        Private licenseObjectIdField As String
        
        ''' <summary>
        ''' This serial key is a separate copy from the one on the license record, and nothing keeps
        ''' the two equal.
        ''' </summary>
        Private serialKeyField As String
        
        '''<remarks/>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ClientId() As Integer
            Get
                Return Me.clientIdField
            End Get
            Set
                Me.clientIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PasswordServer() As String
            Get
                Return Me.passwordServerField
            End Get
            Set
                Me.passwordServerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property WelraviaServer() As String
            Get
                Return Me.welraviaServerField
            End Get
            Set
                Me.welraviaServerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EbookServer() As String
            Get
                Return Me.ebookServerField
            End Get
            Set
                Me.ebookServerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PasswordDatabase() As String
            Get
                Return Me.passwordDatabaseField
            End Get
            Set
                Me.passwordDatabaseField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property WelraviaDatabsase() As String
            Get
                Return Me.welraviaDatabsaseField
            End Get
            Set
                Me.welraviaDatabsaseField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EbookDatabase() As String
            Get
                Return Me.ebookDatabaseField
            End Get
            Set
                Me.ebookDatabaseField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PasswordUser() As String
            Get
                Return Me.passwordUserField
            End Get
            Set
                Me.passwordUserField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property WelraviaUser() As String
            Get
                Return Me.welraviaUserField
            End Get
            Set
                Me.welraviaUserField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EbookUser() As String
            Get
                Return Me.ebookUserField
            End Get
            Set
                Me.ebookUserField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PasswordPassword() As String
            Get
                Return Me.passwordPasswordField
            End Get
            Set
                Me.passwordPasswordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property WelraviaPassword() As String
            Get
                Return Me.welraviaPasswordField
            End Get
            Set
                Me.welraviaPasswordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EbookPassword() As String
            Get
                Return Me.ebookPasswordField
            End Get
            Set
                Me.ebookPasswordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ConfigurationName() As String
            Get
                Return Me.configurationNameField
            End Get
            Set
                Me.configurationNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LicenseId() As Integer
            Get
                Return Me.licenseIdField
            End Get
            Set
                Me.licenseIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ProjectCode() As String
            Get
                Return Me.projectCodeField
            End Get
            Set
                Me.projectCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LibraryCategory() As Integer
            Get
                Return Me.libraryCategoryField
            End Get
            Set
                Me.libraryCategoryField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LibraryPrice() As Decimal
            Get
                Return Me.libraryPriceField
            End Get
            Set
                Me.libraryPriceField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LibraryName() As String
            Get
                Return Me.libraryNameField
            End Get
            Set
                Me.libraryNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ProductVersion() As String
            Get
                Return Me.productVersionField
            End Get
            Set
                Me.productVersionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LicenseObjectId() As String
            Get
                Return Me.licenseObjectIdField
            End Get
            Set
                Me.licenseObjectIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
                Me.serialKeyField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_SatelliteInfo
        
        ''' <summary>
        ''' Defines the satellite record, which GetTrainingSatellites returns as an array.
        ''' ProgramCode is a plain string, and nothing in the class enforces that it is unique or
        ''' non-empty.
        ''' </summary>
        Private programCodeField As String
        
        Private descriptionField As String
        
        Private creationDateField As Date
        
        ''' <summary>
        ''' IsActive defaults to False, so a reply that omits the element reads as inactive.
        ''' </summary>
        Private isActiveField As Boolean
        
        ''' <summary>
        ''' The training video address is stored as an arbitrary string and is not checked for form.
        ''' </summary>
        Private urlTrainingVideoField As String
        
        ''' <summary>
        ''' TrainingProject is an Integer while TrainingProjectVersion is text. They are set
        ''' independently, and nothing checks that they belong together.
        ''' </summary>
        Private trainingProjectField As Integer
        
        Private trainingProjectVersionField As String
        
        '''<remarks/>
        Public Property ProgramCode() As String
            Get
                Return Me.programCodeField
            End Get
            Set
                Me.programCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsActive() As Boolean
            Get
                Return Me.isActiveField
            End Get
            Set
                Me.isActiveField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UrlTrainingVideo() As String
            Get
                Return Me.urlTrainingVideoField
            End Get
            Set
                Me.urlTrainingVideoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TrainingProject() As Integer
            Get
                Return Me.trainingProjectField
            End Get
            Set
                Me.trainingProjectField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TrainingProjectVersion() As String
            Get
                Return Me.trainingProjectVersionField
            End Get
            Set
                Me.trainingProjectVersionField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_SatelliteSerialKeyInfo
        
        ''' <summary>
        ''' Defines the serial key record, returned singly by GetSatelliteSerialKey and as an array
        ''' by GetProjectSerialKey. It shares ProgramCode, CreationDate and IsActive with the
        ''' satellite record by name only, with no shared base, so a change to one type does not
        ''' reach the other.
        ''' </summary>
        Private programCodeField As String
        
        Private serialKeyField As String
        
        Private creationDateField As Date
        
        Private isActiveField As Boolean
        
        ''' <summary>
        ''' An unset or missing expiration date is Date.MinValue, not Nothing, because Date is a
        ''' value type.
        ''' </summary>
        Private expirationDateField As Date
        
        Private saleCodeField As String
        
        ''' <summary>
        ''' Double is binary floating point, so a quantity such as 0.1 is stored as the nearest
        ''' double. XmlSerializer writes it in a round-trip form that reads back as the same double.
        ''' </summary>
        Private saleQuantityField As Double
        
        ''' <summary>
        ''' A missing IsDelivered element reads as False, the same as an explicit false.
        ''' </summary>
        Private isDeliveredField As Boolean
        
        '''<remarks/>
        Public Property ProgramCode() As String
            Get
                Return Me.programCodeField
            End Get
            Set
                Me.programCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
                Me.serialKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsActive() As Boolean
            Get
                Return Me.isActiveField
            End Get
            Set
                Me.isActiveField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExpirationDate() As Date
            Get
                Return Me.expirationDateField
            End Get
            Set
                Me.expirationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SaleCode() As String
            Get
                Return Me.saleCodeField
            End Get
            Set
                Me.saleCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SaleQuantity() As Double
            Get
                Return Me.saleQuantityField
            End Get
            Set
                Me.saleQuantityField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsDelivered() As Boolean
            Get
                Return Me.isDeliveredField
            End Get
            Set
                Me.isDeliveredField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_ServerInfo
        
        ''' <summary>
        ''' Server connection details returned by GetMinetraConnectionInfo. String members that are
        ''' Nothing are left out of the XML.
        ''' </summary>
        Private serverField As String
        
        Private userNameField As String
        
        ''' <summary>
        ''' The password is kept as a plain string with no processing, alongside the server and user
        ''' name.
        ''' </summary>
        Private passwordField As String
        
        '''<remarks/>
        Public Property Server() As String
            Get
                Return Me.serverField
            End Get
            Set
                Me.serverField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class CanCreateNewProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of CanCreateNewProject, where element 0 holds the Boolean answer.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Failure or cancellation throws here, before any answer is produced, so a caller
                ' never sees a default False for a call that did not complete.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element still converts to False. A completed call with no value
                ' therefore looks like a refusal.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class CreateDemoLicenseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of CreateDemoLicense, where element 0 is expected to be a license
        ''' record.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_LicenseInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' CType to a class type lets Nothing pass through, so Result can be Nothing
                ' without an exception. An element of any other type raises InvalidCastException
                ' at this line, when Result is read.
                Return CType(Me.results(0),CLS_LicenseInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class CreateProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of CreateProject, where element 0 is an Integer.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' CType of Nothing to Integer gives 0, and a boxed Integer such as 42 unboxes to
                ' 42. A completed call with no value therefore reads as 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class CreateTrainingProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of CreateTrainingProject, using the same Integer contract as
        ''' CreateProject.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' The VB conversion is checked. A boxed Long of 3000000000, which is above
                ' Integer.MaxValue, would throw an OverflowException here instead of wrapping
                ' around.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class DeleteProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of DeleteProject, where element 0 holds the Boolean outcome.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' As with the other Boolean replies, Nothing converts to False, so an empty reply
                ' reads as a failed delete.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetMinetraConnectionInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Completion data for GetMinetraConnectionInfo.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        ''' <summary>
        ''' Built like the other completion classes: the base keeps the error, cancel flag and user
        ''' state, and the reply array is stored as given.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_ServerInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast yields the server record or Nothing. A value of another type throws an
                ' InvalidCastException when Result is read.
                Return CType(Me.results(0),CLS_ServerInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetDatabaseUseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of GetDatabaseUse, where element 0 is an Integer.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing in element 0 reads as 0, so an empty reply and a real count of zero look
                ' alike.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetLicenseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of GetLicense, using the same license record type as
        ''' CreateDemoLicense.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_LicenseInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the stored license object itself. Every read of Result yields the same
                ' instance, so changes made through one read are visible in the next.
                Return CType(Me.results(0),CLS_LicenseInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetLicenseOwnerCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of GetLicenseOwner, where element 0 is a client record.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_ClientInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing passes through unchanged, so callers see Nothing when the reply held no
                ' client record.
                Return CType(Me.results(0),CLS_ClientInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetProjectByCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of GetProjectByCode, where element 0 is a single project record.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_ProjectInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to the project record. Nothing passes through, and an element of
                ' another type throws an InvalidCastException.
                Return CType(Me.results(0),CLS_ProjectInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of GetProject, which has the same shape as GetProjectByCode.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_ProjectInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the same stored instance on every read; the getter builds no copy.
                Return CType(Me.results(0),CLS_ProjectInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetProjectSerialKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of GetProjectSerialKey, where element 0 is an array of serial key
        ''' records.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_SatelliteSerialKeyInfo()
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast needs element 0 to be a serial key array or Nothing. An empty reply can
                ' be either Nothing or a zero-length array, and the two stay distinct. The array
                ' returned is the stored one, so edits to it persist across reads.
                Return CType(Me.results(0),CLS_SatelliteSerialKeyInfo())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetProjectsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of GetProjects, where element 0 is an array of project records.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_ProjectInfo()
            Get
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to a project array. Nothing and a zero-length array are both
                ' possible results, and they stay distinct.
                Return CType(Me.results(0),CLS_ProjectInfo())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetSatelliteSerialKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of GetSatelliteSerialKey, where element 0 is a single serial key
        ''' record.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_SatelliteSerialKeyInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to one serial key record. Nothing passes through, and an element
                ' of another type throws an InvalidCastException.
                Return CType(Me.results(0),CLS_SatelliteSerialKeyInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetTrainingSatellitesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Carries the reply of GetTrainingSatellites, where element 0 is an array of satellite
        ''' records.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_SatelliteInfo()
            Get
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to a satellite array and returns the stored array itself, so a
                ' caller that edits it changes what later reads of Result return.
                Return CType(Me.results(0),CLS_SatelliteInfo())
            End Get
        End Property
    End Class
    
End Namespace
