' Stand-in for System.DirectoryServices.AccountManagement as CLS_ActiveDirectory uses it: PrincipalContext,
' Principal, UserPrincipal, PrincipalSearcher, PrincipalSearchResult, ContextType, IdentityType. A plain stand-in: no directory can be reached
' here, so it holds no account. No credentials are valid, no identity is found, searches find nothing and
' the process runs under no directory account.

Namespace System.DirectoryServices.AccountManagement

    Public Enum ContextType
        Domain = 0
    End Enum

    Public Enum IdentityType
        SamAccountName = 0
        Guid
    End Enum

    Public NotInheritable Class PrincipalContext
        Implements IDisposable

        Public Sub New(ByVal contextType As ContextType)
            Me.New(contextType, Nothing, Nothing, Nothing)
        End Sub

        Public Sub New(ByVal contextType As ContextType, ByVal name As String)
            Me.New(contextType, name, Nothing, Nothing)
        End Sub

        Public Sub New(ByVal contextType As ContextType, ByVal name As String, ByVal userName As String, ByVal password As String)
        End Sub

        ''' <summary>Always False: the empty directory holds no account.</summary>
        Public Function ValidateCredentials(ByVal userName As String, ByVal password As String) As Boolean
            Return False
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Principal
        Implements IDisposable

        ''' <summary>The context the principal was found in or made for.</summary>
        Public ReadOnly Property Context As PrincipalContext

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class UserPrincipal
        Inherits Principal

        ''' <summary>A user to search for (a query filter) in the context.</summary>
        Public Sub New(ByVal context As PrincipalContext)
        End Sub

        ''' <summary>The directory account the process runs under: Nothing, as there is none.</summary>
        Public Shared ReadOnly Property Current As UserPrincipal
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>Nothing: no account matches in the empty directory.</summary>
        Public Shared Function FindByIdentity(ByVal context As PrincipalContext, ByVal identityType As IdentityType, ByVal identityValue As String) As UserPrincipal
            Return Nothing
        End Function

        Public ReadOnly Property StructuralObjectClass As String
        Public ReadOnly Property Enabled As Boolean?
        Public ReadOnly Property Guid As Guid?
        Public ReadOnly Property SamAccountName As String
        Public ReadOnly Property Name As String
        Public ReadOnly Property GivenName As String
        Public ReadOnly Property Surname As String
        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property Description As String
        Public ReadOnly Property LastLogon As Date?
        Public ReadOnly Property UserPrincipalName As String

        ''' <summary>The directory entry behind the account: Nothing, as no account comes from a directory here.</summary>
        Public Function GetUnderlyingObject() As Object
            Return Nothing
        End Function
    End Class

    Public NotInheritable Class PrincipalSearcher
        Implements IDisposable

        Public Sub New(ByVal queryFilter As UserPrincipal)
        End Sub

        ''' <summary>Finds nothing in the empty directory.</summary>
        Public Function FindAll() As PrincipalSearchResult(Of Principal)
            Return New PrincipalSearchResult(Of Principal)()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The principals a search found; disposing it releases them.</summary>
    Public Class PrincipalSearchResult(Of T As Principal)
        Inherits List(Of T)
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
