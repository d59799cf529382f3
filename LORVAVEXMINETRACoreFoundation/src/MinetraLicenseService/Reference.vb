' Defines the record types and asynchronous-completion payloads that a SOAP web-service client
' built on System.Web.Services and XmlSerializer uses. The three CLS_ classes are plain records,
' each backed by private fields. XmlSerializer reads and writes them through their public
' read/write properties, and all three share one XML namespace. Each ...CompletedEventArgs class
' holds the outcome of one asynchronous call: its Friend constructor stores the raw results array
' with the error, cancellation flag and caller state, and Result later turns element zero into
' that call's return type. Reading Result first rethrows any stored failure, so the error must be
' handled around that read.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MinetraLicenseService
    
    ''' <summary>
    ''' XmlType puts this record in the service's XML namespace so its element names resolve against
    ''' that namespace when serialized. Serializable lets runtime serializers copy the private
    ''' fields directly. DebuggerStepThrough makes the debugger step over the trivial accessors
    ''' instead of stopping in them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_SatelliteInfo
        
        ''' <summary>
        ''' No property validates, trims or converts what it stores. A String field left unset stays
        ''' Nothing, and XmlSerializer omits a Nothing string from the XML it writes.
        ''' </summary>
        Private programCodeField As String
        
        Private descriptionField As String
        
        ''' <summary>
        ''' A Date field left unset holds Date.MinValue and is still written to XML, because Date is
        ''' a value type and is never omitted.
        ''' </summary>
        Private creationDateField As Date
        
        ''' <summary>
        ''' Defaults to False, and an absent XML element also leaves it False, so False alone does
        ''' not show that the service sent the value.
        ''' </summary>
        Private isActiveField As Boolean
        
        Private urlTrainingVideoField As String
        
        ''' <summary>
        ''' Defaults to 0 when no element arrives, so a received 0 cannot be told apart from an
        ''' absent value.
        ''' </summary>
        Private trainingProjectField As Integer
        
        ''' <summary>
        ''' Kept as a String, unlike the Integer TrainingProject beside it, so comparing the two
        ''' needs an explicit conversion on one side.
        ''' </summary>
        Private trainingProjectVersionField As String
        
        ''' <summary>
        ''' XmlSerializer handles only public members it can both read and write. Removing a setter
        ''' here would drop the member from deserialization and leave its field at the default.
        ''' </summary>
        Public Property ProgramCode() As String
            Get
                Return Me.programCodeField
            End Get
            Set
                Me.programCodeField = value
            End Set
        End Property
        
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Returns the stored Date unchanged. No time-zone adjustment happens in the accessor, so
        ''' any zone handling is whatever XmlSerializer applied when reading the XML.
        ''' </summary>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        Public Property IsActive() As Boolean
            Get
                Return Me.isActiveField
            End Get
            Set
                Me.isActiveField = value
            End Set
        End Property
        
        Public Property UrlTrainingVideo() As String
            Get
                Return Me.urlTrainingVideoField
            End Get
            Set
                Me.urlTrainingVideoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Getter and setter pass the Integer straight through, so a negative or zero value is
        ''' accepted as is.
        ''' </summary>
        Public Property TrainingProject() As Integer
            Get
                Return Me.trainingProjectField
            End Get
            Set
                Me.trainingProjectField = value
            End Set
        End Property
        
        Public Property TrainingProjectVersion() As String
            Get
                Return Me.trainingProjectVersionField
            End Get
            Set
                Me.trainingProjectVersionField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Uses the same serialization attributes as CLS_SatelliteInfo. It shares the ProgramCode,
    ''' CreationDate and IsActive names with that class by name only; there is no common base type,
    ''' so code handling both must read each type's properties separately.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_SatelliteSerialKeyInfo
        
        Private programCodeField As String
        
        ''' <summary>
        ''' Stored verbatim, with no case folding or whitespace trimming, so two keys that differ
        ''' only in case are different values here.
        ''' </summary>
        Private serialKeyField As String
        
        Private creationDateField As Date
        
        Private isActiveField As Boolean
        
        ''' <summary>
        ''' Like creationDateField, this stays at Date.MinValue when unset, which compares earlier
        ''' than any other Date value in a plain less-than test.
        ''' </summary>
        Private expirationDateField As Date
        
        Private saleCodeField As String
        
        ''' <summary>
        ''' A Double, so a fractional quantity such as 2.5 round-trips through XML unchanged. A
        ''' whole number like 3 is held as 3.0.
        ''' </summary>
        Private saleQuantityField As Double
        
        ''' <summary>
        ''' False both when the service sends False and when it sends no element, exactly as with
        ''' isActiveField.
        ''' </summary>
        Private isDeliveredField As Boolean
        
        Public Property ProgramCode() As String
            Get
                Return Me.programCodeField
            End Get
            Set
                Me.programCodeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Exposes serialKeyField through a plain get/set pair. Setting it never changes IsActive,
        ''' ExpirationDate or any other field.
        ''' </summary>
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
                Me.serialKeyField = value
            End Set
        End Property
        
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        Public Property IsActive() As Boolean
            Get
                Return Me.isActiveField
            End Get
            Set
                Me.isActiveField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Independent of CreationDate. Nothing here enforces that the expiration comes after the
        ''' creation, so callers cannot rely on that ordering.
        ''' </summary>
        Public Property ExpirationDate() As Date
            Get
                Return Me.expirationDateField
            End Get
            Set
                Me.expirationDateField = value
            End Set
        End Property
        
        Public Property SaleCode() As String
            Get
                Return Me.saleCodeField
            End Get
            Set
                Me.saleCodeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Returns the Double as stored. Narrowing it with CInt rounds to the nearest even integer:
        ''' 2.5 becomes 2 and 3.5 becomes 4.
        ''' </summary>
        Public Property SaleQuantity() As Double
            Get
                Return Me.saleQuantityField
            End Get
            Set
                Me.saleQuantityField = value
            End Set
        End Property
        
        Public Property IsDelivered() As Boolean
            Get
                Return Me.isDeliveredField
            End Get
            Set
                Me.isDeliveredField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds three String properties under the same XML namespace and attributes as the other
    ''' records. Any of them left Nothing is left out of the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ServerInfo
        
        ''' <summary>
        ''' All three fields start as Nothing, and each is assigned only through its property
        ''' setter.
        ''' </summary>
        Private serverField As String
        
        Private userNameField As String
        
        Private passwordField As String
        
        Public Property Server() As String
            Get
                Return Me.serverField
            End Get
            Set
                Me.serverField = value
            End Set
        End Property
        
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Like the other two properties, this returns exactly what was last assigned, with no
        ''' transformation in get or set.
        ''' </summary>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Completion payload for an asynchronous call whose answer is a Boolean. Every
    ''' ...CompletedEventArgs class below follows this same shape and differs only in the type
    ''' Result converts to.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CanCreateNewProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Hidden from debugger variable windows, so inspecting the args shows the typed Result
        ''' rather than the untyped array.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        ''' <summary>
        ''' Friend restricts construction to code in this assembly. The base constructor keeps
        ''' exception, cancelled and userState for the inherited Error, Cancelled and UserState
        ''' members.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array is stored by reference, so whoever built it still shares it with this
            ' object.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' RaiseExceptionIfNecessary throws TargetInvocationException wrapping Error when
                ' the call failed, or InvalidOperationException when it was cancelled. Result
                ' therefore never returns a value from a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Only element 0 is read, and any further elements are ignored. If element 0 is
                ' Nothing, VB conversion yields False instead of throwing. A Nothing results array
                ' throws NullReferenceException, and an empty one throws IndexOutOfRangeException.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same shape as the class above, but Result is a reference type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CreateDemoLicenseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_LicenseInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Element 0 of Nothing returns Nothing, so callers must check before
                ' dereferencing. An element of any other object type throws InvalidCastException.
                Return CType(Me.results(0),CLS_LicenseInfo)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion payload for a call answered with an Integer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CreateProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' A boxed 42 in element 0 returns 42. Nothing converts to 0, which looks the same
                ' as a real zero from the service.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Identical in shape to CreateProjectCompletedEventArgs, but a distinct type, so neither can
    ''' be passed where a handler expects the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CreateTrainingProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                ' The exception check comes before the array is touched, so a failed call reports
                ' its own error rather than a cast or index error from a missing result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion payload whose Result is a Boolean.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class DeleteProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' A boxed True returns True. Nothing and a boxed False both return False, so False
                ' does not reveal whether the service sent a value.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is typed Integer, not Boolean. Callers get the service's number unchanged, and any
    ''' meaning of particular values comes from the service.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ExistsRFCCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Element 0 holding a boxed Integer 1 returns 1. The VB conversion would also turn
                ' a numeric string such as "1" into 1.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Delivers a CLS_ServerInfo record.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetMinetraConnectionInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_ServerInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the same instance held in the results array, not a copy, so changes made
                ' through it are visible to every later reader of these args.
                Return CType(Me.results(0),CLS_ServerInfo)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Integer result, following the CreateProject pattern.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetDatabaseUseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' An absent value reads as 0, just like an actual 0 returned by the service.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is a System.Data.DataTable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetFoliosDescargadosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the stored DataTable itself without cloning it, so a handler that adds
                ' or removes rows changes what later reads of Result see.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Integer result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetFoliosLicenseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Reading Result repeatedly repeats the exception check each time, so a failed
                ' call throws on every read, not just the first.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result uses the same record type as CreateDemoLicenseCompletedEventArgs, so code that
    ''' consumes one result can consume the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetLicenseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_LicenseInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' A reference cast: Nothing passes through as Nothing, and a mismatched type
                ' throws InvalidCastException.
                Return CType(Me.results(0),CLS_LicenseInfo)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion payload whose Result is a CLS_ClientInfo record.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetLicenseOwnerCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_ClientInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' If Error is set, RaiseExceptionIfNecessary throws before the cast, so a Nothing
                ' element from a failed call is never returned.
                Return CType(Me.results(0),CLS_ClientInfo)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is a String.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetObtenerUrlDescargaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing stays Nothing through this conversion, so a test for an empty string
                ' alone misses the null case. String.IsNullOrEmpty covers both.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' DataTable result, with the same sharing rules as GetFoliosDescargadosCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetObtenerVersionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' The table is handed back as received, so it may have zero rows. Count the rows
                ' before indexing into them.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-record result of the project type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetProjectByCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_ProjectInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing here means the service returned no record, or the call's result element
                ' was absent. Both arrive as Nothing.
                Return CType(Me.results(0),CLS_ProjectInfo)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same result type and behavior as GetProjectByCodeCompletedEventArgs; only the completing
    ''' operation differs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_ProjectInfo
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CLS_ProjectInfo)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is an array of CLS_SatelliteSerialKeyInfo records rather than a single record.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetProjectSerialKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_SatelliteSerialKeyInfo()
            Get
                Me.RaiseExceptionIfNecessary
                ' An empty array and Nothing are distinct outcomes: For Each over an empty array
                ' runs zero times, but over Nothing it throws NullReferenceException.
                Return CType(Me.results(0),CLS_SatelliteSerialKeyInfo())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Array result of project records.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetProjectsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_ProjectInfo()
            Get
                Me.RaiseExceptionIfNecessary
                ' The array is returned by reference, so replacing an element through Result
                ' alters what other readers of these args see.
                Return CType(Me.results(0),CLS_ProjectInfo())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single key record, unlike the array returned by GetProjectSerialKeyCompletedEventArgs. The
    ''' two casts are not interchangeable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetSatelliteSerialKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_SatelliteSerialKeyInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' An element 0 holding an array of records would throw InvalidCastException here,
                ' because this Result expects one record.
                Return CType(Me.results(0),CLS_SatelliteSerialKeyInfo)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Array of CLS_SatelliteInfo records.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetTrainingSatellitesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_SatelliteInfo()
            Get
                Me.RaiseExceptionIfNecessary
                ' Array index 0 of Result is the first satellite record. Check Result.Length
                ' first, because an empty array makes index 0 throw.
                Return CType(Me.results(0),CLS_SatelliteInfo())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Third DataTable-returning payload; the same shared-table rules apply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetVersionByLicenseAndProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' If the call was cancelled, InvalidOperationException is thrown here even when a
                ' table sits in element 0.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' String result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns whatever text the service sent, including Nothing, without trimming.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is a String array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ListasRFCCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String()
            Get
                Me.RaiseExceptionIfNecessary
                ' Check Result for Nothing before using Length or For Each. An empty array is safe
                ' to loop over and simply yields no iterations.
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Integer result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class LoadBlacklistCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' VB conversion also accepts other numeric boxes: a boxed Long 7 returns 7, but a
                ' Long above 2147483647 throws OverflowException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same Integer result shape as LoadBlacklistCompletedEventArgs, as a separate type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class LoadBlacklistIndividualCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' UserState, kept by the base class, lets a caller match this completion to the
                ' request that started it when several calls are pending.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Boolean result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class RecoverSecurityCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' As with the other Boolean payloads, Nothing and False are indistinguishable
                ' after this conversion.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The only payload here whose Result is a Long.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class RegisterSatelliteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Long
            Get
                Me.RaiseExceptionIfNecessary
                ' A boxed 5000000000 returns 5000000000. Narrowing it with CInt would throw
                ' OverflowException, since Integer stops at 2147483647.
                Return CType(Me.results(0),Long)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Boolean result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class RegisterSatelliteSerialKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Cancelled and Error are also readable directly from the base class, so a handler
                ' can test them instead of letting this getter throw.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is a String rather than a Boolean; its content is whatever text the service returned.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class SatelliteSerialIsValidForRegisterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing passes through unchanged, so a caller comparing the result with a
                ' literal should allow for a Nothing value.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Integer result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class SaveInfoCambioCFDI33CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' A boxed Integer 0 and a missing value both return 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Boolean result, the last payload in this namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class SaveSecurityInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' A boxed True returns True. Any stored failure is rethrown one line earlier, so
                ' reaching this line means the call neither failed nor was cancelled.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
End Namespace
