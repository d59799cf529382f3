' Builds, edits and filters the navigation menu, with storage handled by the CLS_NIVMEN00 object
' in ObjDataLayer. An executable entry is a CLS_MenuInfo paired with a satellite
' CLS_MenuOptionInfo, whose ItemType comes from an option type looked up by name through
' CLS_OptionType. Groups are created inactive with no option, and options are created active with
' one. GetMenuForUser matches the full menu table against the user's permission rows from
' CLS_MenuPermitions and keeps only the matching rows. Several methods log failures to the console
' and rethrow them with a Spanish message.
Imports System.Drawing
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects

Namespace Welravia.BusinessLayer

    ''' <summary>
    ''' Business layer for the navigation menu. Every data call goes through the object built in the
    ''' constructor, so ObjDataLayer is never Nothing after construction.
    ''' </summary>
    Public Class CLS_MENU
        Private WithEvents ObjDataLayer As CLS_NIVMEN00

        Sub New()
            ObjDataLayer = New CLS_NIVMEN00()
        End Sub
        Public Sub New(ByVal ConnectionString As String)
            ' The connection string is given to the data layer's constructor. The parameterless
            ' constructor above leaves the connection to whatever CLS_NIVMEN00 sets itself.
            ObjDataLayer = New CLS_NIVMEN00(ConnectionString)

        End Sub
        ''' <summary>
        ''' Obtiene o Establece el String de Conexión
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ConnectionString() As String
            Get
                Return ObjDataLayer.ConnectionString
            End Get
            Set(ByVal Value As String)
                If Not ObjDataLayer Is Nothing Then
                    ObjDataLayer.ConnectionString = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Obtiene Objeto de Negocios para un ID de Menú dado.
        ''' </summary>
        ''' <param name="Id"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_MenuInfo
            Return ObjDataLayer.GetEntityObject(Id)
        End Function

        Public Function GetMenu() As DataTable
            Return ObjDataLayer.GetSimpleMenuTable()
        End Function
        ''' <summary>
        ''' Elimina un Item de Menú y sus dependencias.
        ''' </summary>
        ''' <param name="Id"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Delete(ByVal Id As Integer) As Boolean
            ' The data layer's integer result is reduced to a flag: any nonzero value counts as
            ' success and 0 as failure.
            Dim ok As Integer = ObjDataLayer.Delete(Id)
            Return ok <> 0
        End Function
        ''' <summary>
        ''' Obtiene los Objetos de Negocios con los parametros suminestrados a traves del objeto Menu
        ''' </summary>
        ''' <param name="Menu"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FindBy(ByVal Menu As CLS_MenuInfo) As List(Of CLS_MenuInfo)

            Return ObjDataLayer.FindBy(Menu)

        End Function
        ''' <summary>
        ''' Crear un nuevo item en el menú
        ''' </summary>
        ''' <param name="MenuConfig"></param>
        ''' <param name="OptionConfig"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateMenuItem(ByVal MenuConfig As CLS_MenuInfo, ByVal OptionConfig As CLS_MenuOptionInfo) As Integer


            Return ObjDataLayer.CreateMenuItem(MenuConfig, OptionConfig)
        End Function
        ''' <summary>
        ''' Crea un item de menú tipo grupo de opciones
        ''' </summary>
        ''' <param name="ParentId"></param>
        ''' <param name="Caption"></param>
        ''' <param name="Description"></param>
        ''' <param name="ProgramCode"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateMenuItem(ByVal ParentId As Integer, ByVal Caption As String, ByVal Description As String, ByVal ProgramCode As String) As Integer
            Try

                Dim MenuItem As New CLS_MenuInfo()

                With MenuItem
                    ' A group entry is stored inactive with SystemId fixed at 1, and Nothing is
                    ' passed as its option, so no satellite option is supplied.
                    .IsActive = False
                    .ParentId = ParentId
                    .OptionName = Caption
                    .Description = Description
                    .SystemId = 1
                    .ProgramCode = ProgramCode
                End With


                Return CreateMenuItem(MenuItem, Nothing)

            Catch ex As Exception
                Dim msg As String = String.Format("Hubo un error al tratar de crear el item en el menú. {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Returns 0 without creating anything when OptionType is empty or matches no stored option
        ''' type, because no Return is reached then. Unlike the other overload it has no Try block,
        ''' so errors reach the caller unwrapped.
        ''' </summary>
        Public Function CreateMenuOption(ByVal ParentId As Integer, ByVal Caption As String, ByVal Description As String, ByVal OptionType As String, ByVal OptionId As Integer, ByVal Icon As Byte(), ByVal UrlDocumentation As String, ByVal ProgramCode As String) As Integer
            If Not String.IsNullOrEmpty(OptionType) Then


                Dim OptionTypeFilter As New CLS_OptionTypeInfo()
                OptionTypeFilter.OptionType = OptionType
                Dim OptionTypeControl As New CLS_OptionType()
                Dim OptionTypes As List(Of CLS_OptionTypeInfo) = OptionTypeControl.FindBy(OptionTypeFilter)
                If OptionTypes IsNot Nothing AndAlso OptionTypes.Count > 0 Then
                    Dim MenuItem As New CLS_MenuInfo()
                    With MenuItem
                        .IsActive = True
                        .ParentId = ParentId
                        .OptionName = Caption
                        .Description = Description
                        .SystemId = 1
                        .ProgramCode = ProgramCode
                    End With

                    'SE CREA UN ITEM SATÉLITE 
                    Dim MenuOption As New CLS_MenuOptionInfo()

                    MenuOption.FileFullPath = String.Empty
                    ' The type name is trimmed and upper-cased before matching, so " consulta lgc
                    ' " with OptionId 42 gives Parameters "-o42", while any other type gives
                    ' "-l42". The two prefixes are among those listed by GetParameterOptions.
                    Select Case OptionType.Trim().ToUpper()

                        Case "OPCIÓN LGC", "CONSULTA LGC", "PARAMETRIZACIÓN"
                            MenuOption.Parameters = String.Format("-o{0}", OptionId)

                        Case Else
                            MenuOption.Parameters = String.Format("-l{0}", OptionId)
                    End Select
                    ' When several option types match the filter, the first one returned supplies
                    ' ItemType. The OptionId is also kept as text in LongDescription.
                    MenuOption.ItemType = OptionTypes(0).Id
                    MenuOption.LongDescription = CStr(OptionId)
                    MenuOption.ShortDescription = Caption
                    MenuOption.ProgramCode = ProgramCode


                    MenuOption.Icon = Icon
                    MenuOption.UrlDocumentation = UrlDocumentation

                    Return CreateMenuItem(MenuItem, MenuOption)
                End If
            End If
        End Function
        ''' <summary>
        ''' Stores AssemblyPath and Parameters exactly as given, with no prefix added, and leaves
        ''' LongDescription and ShortDescription unset. It returns 0 in the same way when no option
        ''' type is found, and errors are logged and rethrown wrapped.
        ''' </summary>
        Public Function CreateMenuOption(ByVal ParentId As Integer, ByVal Caption As String, ByVal Description As String, ByVal OptionType As String, ByVal AssemblyPath As String, ByVal Parameters As String, ByVal Icon As Byte(), ByVal UrlDocumentacion As String, ByVal ProgramCode As String) As Integer
            Try
                If Not String.IsNullOrEmpty(OptionType) Then
                    Dim OptionTypeFilter As New CLS_OptionTypeInfo()
                    OptionTypeFilter.OptionType = OptionType
                    Dim OptionTypeControl As New CLS_OptionType()
                    Dim OptionTypes As List(Of CLS_OptionTypeInfo) = OptionTypeControl.FindBy(OptionTypeFilter)
                    If OptionTypes IsNot Nothing AndAlso OptionTypes.Count > 0 Then
                        Dim MenuItem As New CLS_MenuInfo()
                        With MenuItem
                            .IsActive = True
                            .ParentId = ParentId
                            .OptionName = Caption
                            .Description = Description
                            .SystemId = 1
                            .ProgramCode = ProgramCode
                        End With


                        Dim MenuOption As New CLS_MenuOptionInfo()
                        With MenuOption
                            .FileFullPath = AssemblyPath
                            .Parameters = Parameters
                            .ItemType = OptionTypes(0).Id
                            .ProgramCode = ProgramCode
                            .Icon = Icon
                            .UrlDocumentation = UrlDocumentacion
                        End With
                        Return CreateMenuItem(MenuItem, MenuOption)
                    End If
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("Hubo un error al tratar de crear el item en el menú. {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' An Id of 0 creates the entry together with its option and returns the data layer's
        ''' result. Otherwise the menu row is updated, and the option only when it already has an Id
        ''' above 0, so a new option cannot be attached to an existing entry here. The existing Id
        ''' is returned.
        ''' </summary>
        Public Function Save(ByVal MenuInfo As CLS_MenuInfo, ByVal OptionInfo As CLS_MenuOptionInfo) As Integer
            If MenuInfo.Id = 0 Then
                Return ObjDataLayer.CreateMenuItem(MenuInfo, OptionInfo)
            Else
                ObjDataLayer.Update(MenuInfo)
                If OptionInfo IsNot Nothing AndAlso OptionInfo.Id > 0 Then
                    ' CLS_FILE01 is built with its parameterless constructor, so this object's
                    ' ConnectionString is not passed to it.
                    Dim df01 As New CLS_FILE01
                    df01.Update(OptionInfo)
                End If
                Return MenuInfo.Id
            End If
        End Function

        Public Function GetMenuForUser(ByVal Usuario As CLS_USUARIO) As DataTable
            ' A Nothing user fails here with a NullReferenceException, before the other overload's
            ' Try block can wrap it.
            Return GetMenuForUser(Usuario.Iniciales, Usuario.PositionCode, Usuario.GroupCode)

        End Function
        Public Function GetMenuForUser(ByVal Initials As String, ByVal PositionCode As String, ByVal GroupCode As String) As DataTable

            Try

                Dim MenuPermitionsControl As New CLS_MenuPermitions

                ' Both the permissions and the menu tables are read with the same connection
                ' string.
                MenuPermitionsControl.ConnectionString = ConnectionString
                Dim MenuUsuario As DataTable = MenuPermitionsControl.GetAllUserPermitions(Initials, PositionCode, GroupCode)

                Dim Menu As DataTable = GetMenu()
                ' Clone copies only the columns, so the result has the menu's schema and starts
                ' empty. ImportRow then copies the permitted rows in menu order.
                Dim menu_select As DataTable = Menu.Clone
                For Each dr As DataRow In Menu.Rows
                    ' The id value is converted to Integer implicitly; a DBNull there throws and
                    ' is wrapped by the Catch below.
                    Dim id_menu As Integer = dr("id")
                    If (ExisteenMenuUsuario(id_menu, MenuUsuario)) Then
                        menu_select.ImportRow(dr)
                    End If

                Next

                Return menu_select

            Catch ex As Exception
                Dim msg As String = String.Format("Hubo un error al obtener el Menú para el usuario. {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' A menu id counts as permitted if it appears as OPTIONCODE, ID_ITEM_FATHER or
        ''' ID_ITEM_CHILD in any current permission row, checked in that order. For example, group
        ''' 15 stays when some permission row has ID_ITEM_FATHER=15, so parents of permitted options
        ''' remain visible. With no match the function reaches its end and returns False.
        ''' </summary>
        Private Function ExisteenMenuUsuario(ByVal id_menu As Integer, ByVal menuuser As DataTable) As Boolean


            Try
                ' The id is an Integer, so the filter needs no quoting, for example
                ' "OPTIONCODE=15".
                Dim filter As String = String.Format("OPTIONCODE={0}", id_menu)
                Dim foundrows() As DataRow = menuuser.Select(filter, String.Empty, DataViewRowState.CurrentRows)

                If Not foundrows Is Nothing AndAlso foundrows.Length > 0 Then
                    Return True

                Else

                    filter = String.Format("ID_ITEM_FATHER={0}", id_menu)
                    foundrows = menuuser.Select(filter, String.Empty, DataViewRowState.CurrentRows)
                    If Not foundrows Is Nothing AndAlso foundrows.Length > 0 Then
                        Return True

                    Else
                        filter = String.Format("ID_ITEM_CHILD={0}", id_menu)

                        foundrows = menuuser.Select(filter, String.Empty, DataViewRowState.CurrentRows)
                        If Not foundrows Is Nothing AndAlso foundrows.Length > 0 Then
                            Return True


                        End If
                    End If
                End If
            Catch ex As Exception
                ' A failed Select shows a message box instead of rethrowing, and the function
                ' returns False. That row is dropped and the loop goes on, so the message can
                ' appear once for each menu row.
                MessageBox.Show(String.Format("OCURRIO UN ERROR AL RECUPERAR EL MENÚ PERMITIDO PARA EL USUARIO. ERROR {0}", ex.Message))

            End Try
        End Function

        Public Function GetTreeMenuTable() As DataTable
            Return ObjDataLayer.GetTreeMenuTable()
        End Function


        ''' <summary>
        ''' ELIMINA EL ITEM SATÉLITE DADO
        ''' </summary>
        ''' <param name="ProgramCode"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DeleteSatelliteMenu(ByVal ProgramCode As String) As Boolean
            Return ObjDataLayer.DeleteSatelliteMenu(ProgramCode)
        End Function
        ''' <summary>
        ''' Maps the letter codes L, M and O to the parameter prefixes -l, -m and -o. A new
        ''' Hashtable is built on each call, so changing one affects no other caller.
        ''' </summary>
        Public Function GetParameterOptions() As Hashtable

            Dim paramoptions As New Hashtable()
            With paramoptions
                .Add("L", "-l")
                .Add("M", "-m")
                .Add("O", "-o")
            End With

            Return paramoptions
        End Function
        ''' <summary>
        ''' OptionTypeId has no declared type, so it arrives as Object and is handed to the data
        ''' layer unchanged.
        ''' </summary>
        Public Function GetIdNIVMEN00(ByVal OptionTypeId) As Integer

            Return ObjDataLayer.GetIdNIVMEN00(OptionTypeId)
        End Function

    End Class

End Namespace
