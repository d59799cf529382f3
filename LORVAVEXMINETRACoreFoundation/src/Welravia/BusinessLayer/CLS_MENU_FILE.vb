Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.DataLayer

Namespace Welravia.BusinessLayer

    ''' <summary>
    ''' Clase que realiza las operaciones CRUD con la opcion de menu
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_MENU_FILE
        ''' <summary>
        ''' Each constructor creates the data layer object, so every method here can call it without
        ''' a null check.
        ''' </summary>
        Dim ObjDataLayer As CLS_FILE01

#Region "Propiedades"

        Private _ConnectionString As String
        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal value As String)
                ' The value is kept here and also forwarded to the data layer, so both use the
                ' same database.
                Me._ConnectionString = value
                If Me.ObjDataLayer IsNot Nothing Then
                    Me.ObjDataLayer.ConnectionString = value
                End If
            End Set
        End Property

#End Region

#Region "Métodos"

        Public Sub New()
            Me.ObjDataLayer = New CLS_FILE01
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            Me.ObjDataLayer = New CLS_FILE01(ConnectionString)
            Me._ConnectionString = ConnectionString
        End Sub

        ''' <summary>
        ''' Obtener un item configurado
        ''' </summary>
        ''' <param name="Id"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetEntityObject(ByVal Id As Integer, IncludeFile As Boolean) As CLS_MenuOptionInfo
            Return Me.ObjDataLayer.GetEntityObject(Id, IncludeFile)
        End Function

        ''' <summary>
        ''' Guarda un menu de opciones
        ''' </summary>
        ''' <param name="ItemConfig">menu de ofpciones a guardar</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Save(ByVal ItemConfig As CLS_MenuOptionInfo) As Integer
            ' An Id of 0 marks an unsaved option. Any other Id is treated as an existing row to
            ' update.
            If ItemConfig.Id = 0 Then
                'Es una inserción
                Return Me.ObjDataLayer.Insert(ItemConfig)
            Else
                'Es una actualización
                Return Me.ObjDataLayer.Update(ItemConfig)
            End If
        End Function
        ''' <summary>
        ''' Buscar Elementos de Estructura similares a la pasada en el parametro
        ''' </summary>
        ''' <param name="ItemConfig"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FindBy(ByVal ItemConfig As CLS_MenuOptionInfo, IncludeFile As Boolean) As List(Of CLS_MenuOptionInfo)
            Return Me.ObjDataLayer.FindBy(ItemConfig, IncludeFile)
        End Function

        'Esta función se utiliza para obtener el menu de opciones cuando
        Public Function GetMenuOption(MenuId As Integer) As CLS_MenuOptionInfo
            Try
                Dim FilterObj As New CLS_MenuOptionInfo
                Dim menus As List(Of CLS_MenuOptionInfo)
                FilterObj.MenuId = MenuId

                ' File data is not loaded, since only the option fields are needed here.
                menus = Me.FindBy(FilterObj, False)
                Dim ItemsEncontrados As Boolean
                ' A Nothing result from the search is handled the same as an empty list.
                If menus IsNot Nothing Then
                    ItemsEncontrados = menus.Count > 0
                Else
                    ItemsEncontrados = False
                End If

                If ItemsEncontrados Then
                    Return menus.Item(0)
                Else
                    ' This exception is caught by the Catch below, so callers see this message
                    ' wrapped inside the search error message.
                    Throw New Exception("No existe la opción de menu en el sistema, contacte al administrador")
                End If
            Catch ex As Exception
                Dim MsgError As String = String.Format("Error al buscar este menu de opciones en el sistema({0})", ex.Message)
                Console.WriteLine(MsgError)
                Throw New Exception(MsgError)
            End Try
        End Function

        Public Function GetOptionTable() As DataTable
            Return ObjDataLayer.GetOptionTable()
        End Function

        ''' <summary>
        ''' This overload lets the caller choose whether file data is included in the table.
        ''' </summary>
        Public Function GetOptionTable(ByVal IncludeFileData As Boolean) As DataTable
            Return ObjDataLayer.GetOptionTable(IncludeFileData)
        End Function

#End Region

    End Class
End Namespace
