Imports LORVAVEX.EVRERA

Namespace eBOOK.DataLayer.DefaultBooks

    Public Class CLS_BankDAL
        ''' <summary>
        ''' Nombre del libro
        ''' </summary>
        ''' <remarks></remarks>
        Public Const BookName As String = "eBank"

        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub
        ''' <summary>
        ''' Cadena de conexión
        ''' </summary>
        ''' <remarks></remarks>
        Private _ConnectionString As String
        ''' <summary>
        ''' Cadena de conexión
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal Value As String)
                _ConnectionString = Value
            End Set
        End Property
    End Class
End Namespace
