Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects

Namespace Welravia.BusinessLayer
    ''' <summary>
    ''' Opereaciones CRUD con la estructura de la aplicación
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_OptionType
        ''' <summary>
        ''' Created in the constructor, so the ConnectionString setter always finds it and forwards
        ''' the value.
        ''' </summary>
        Dim ObjDataLayer As CLS_EXEC02

#Region "Propiedades"

        Private _ConnectionString As String
        Public Property ConnectionString() As String
            Get
                Return Me._ConnectionString
            End Get
            Set(ByVal value As String)
                Me._ConnectionString = value
                If Me.ObjDataLayer IsNot Nothing Then
                    Me.ObjDataLayer.ConnectionString = Me._ConnectionString
                End If
            End Set
        End Property


#End Region

#Region "Métodos"

        Public Sub New()
            Me.ObjDataLayer = New CLS_EXEC02
        End Sub

        ''' <summary>
        ''' The connection string is passed to the data layer and kept as the value of the
        ''' ConnectionString property.
        ''' </summary>
        Public Sub New(ByVal ConnectionString As String)
            Me.ObjDataLayer = New CLS_EXEC02(ConnectionString)
            Me._ConnectionString = ConnectionString
        End Sub

        ''' <summary>
        ''' Obtiene un elemento de estructura por su Id
        ''' </summary>
        ''' <param name="Id"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_OptionTypeInfo
            Return Me.ObjDataLayer.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' Obtiene un elemento de estructura por su Ruta y nombre del programa definidos por el sistema
        ''' </summary>
        ''' <param name="OptionType">Identificador de la opcion de menu string</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetEntityObject(ByVal OptionType As String) As CLS_OptionTypeInfo
            Return Me.ObjDataLayer.GetEntityObject(OptionType)
        End Function

        ''' <summary>
        ''' Looks up the numeric Id for an option type string through the data layer.
        ''' </summary>
        Public Function GetId(ByVal OptionType As String) As Integer
            Return Me.ObjDataLayer.GetId(OptionType)
        End Function

        Public Function GetOptionTypeTable() As DataTable
            Return Me.ObjDataLayer.GetOptionTypeTable()
        End Function
        ''' <summary>
        ''' Guarda un elemento de estructura
        ''' </summary>
        ''' <param name="ExeConfig">Elemento de estrutura</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Save(ByVal ExeConfig As CLS_OptionTypeInfo) As Integer
            Try
                ' A Nothing argument is rejected with its own message before any database call.
                If ExeConfig IsNot Nothing Then

                    ' Id 0 means a new record to insert. Any other Id updates the existing one.
                    If ExeConfig.Id = 0 Then
                        'Es una inserción
                        Return Me.ObjDataLayer.Insert(ExeConfig)
                    Else
                        'Es una actualización
                        Return Me.ObjDataLayer.Update(ExeConfig)
                    End If
                Else
                    Throw New Exception("No se ha inicializado correctamente el objeto que contiene los datos.")
                End If
            Catch ex As Exception
                ' Every failure, including the Nothing check above, is rethrown as a plain
                ' Exception whose message holds the original one.
                Dim MsgError As String = String.Format("Error al guardar la configuración del menu de  opciones ({0})", ex.Message)
                Console.WriteLine(MsgError)
                Throw New Exception(MsgError)
            End Try
        End Function

        ''' <summary>
        ''' Buscar Elementos de Estructura similares a la pasada en el parametro
        ''' </summary>
        ''' <param name="ExeConfig"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FindBy(ByVal ExeConfig As CLS_OptionTypeInfo) As List(Of CLS_OptionTypeInfo)
            Return Me.ObjDataLayer.FindBy(ExeConfig)
        End Function


#End Region

    End Class

End Namespace
