Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects

Namespace Welravia.BusinessLayer
    ''' <summary>
    ''' Builds the ribbon tree: root pages with ParentId 0, group zones under a page, and menu links
    ''' under a group.
    ''' </summary>
    Public Class CLS_RibbonConfiguration
        Private ObjDataLayer As New DataLayer.CLS_RibbonConfiguration

#Region "Propiedades"


#End Region

#Region "Métodos"

        ''' <summary>
        ''' Obtine las paginas de ribbon sin agrupar
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSimpleTable() As DataTable
            Return Me.ObjDataLayer.GetSimpleTable()
        End Function

        Public Function GetUnassignedOptionMenu() As DataTable
            Return Me.ObjDataLayer.GetUnassignedOptionMenu()
        End Function

        Public Function GetOptionMenu() As DataTable
            Return Me.ObjDataLayer.GetOptionMenu()
        End Function

        Public Function PageAlreadyExists(PageName As String) As Boolean
            Return Me.ObjDataLayer.PageAlreadyExists(PageName)
        End Function

        ''' <summary>
        ''' Matches OptionName against the second column and returns the first match's first column
        ''' as its Id. Returns 0 when the table is Nothing or empty, or when there is no match.
        ''' </summary>
        Public Function GetMenuOptionId(ByVal OptionName As String, ByVal Menu As DataTable) As Integer
            If Menu IsNot Nothing Then
                If Menu.Rows.Count > 0 Then
                    ' Quotes are doubled for the filter expression, so "Can't Save" becomes
                    ' 'Can''t Save'. A Nothing name is searched as an empty string.
                    Dim Rows() As DataRow = Menu.Select(String.Format("{0}='{1}'", Menu.Columns(1).ColumnName, If(OptionName, String.Empty).Replace("'", "''")), String.Empty, DataViewRowState.CurrentRows)
                    If Rows IsNot Nothing Then
                        If Rows.Length > 0 Then
                            Return CInt(Rows(0).Item(0))
                        End If
                    End If
                End If
            End If
        End Function
        ''' <summary>
        ''' Crear og actualizar los enlaces a las opciones de menu, el nombre y codigo de programa
        ''' de la pagina se utilizan para saber a que recurso del sistema es que pertenecen las opciones
        ''' de menu
        ''' </summary>
        ''' <param name="PageName">Nombre de la pagina</param>
        ''' <param name="OptionNames">Opciones de menu a utilizar</param>
        ''' <param name="ProgramCode">programa al que se desean vincular las opciones de menu</param>
        Public Function CreateRibbonPageOptions(ByVal PageName As String, ByVal OptionNames As List(Of String), ByVal ProgramCode As String) As Boolean
            'Detecto si existe la definición de pagina
            If OptionNames IsNot Nothing Then
                ' Returns False when OptionNames is Nothing or empty, since the function then ends
                ' without setting a value.
                If OptionNames.Count > 0 Then

                    ' A page that already exists is left as it is, and the function still returns
                    ' True without adding links.
                    If Not Me.PageAlreadyExists(PageName) Then
                        'No se ha creado el elemento raiz ni el grupo donde se situan las opciones de menu
                        Dim RootId As Integer = Me.InsertParent(New CLS_RibbonConfigurationInfo With {.Descripcion = PageName, .ItemType = CLS_RibbonConfigurationInfo.EItemType.RootPage, .ParentId = 0, .ProgramCode = ProgramCode})
                        ' The group takes the page's name and hangs under the new root page.
                        Dim GroupId As Integer = Me.InsertParent(New CLS_RibbonConfigurationInfo With {.Descripcion = PageName, .ItemType = CLS_RibbonConfigurationInfo.EItemType.GroupZone, .ParentId = RootId, .ProgramCode = ProgramCode})

                        ' Menu options are read once here and reused for every name in the loop.
                        Dim MenuOptions As DataTable = Me.GetOptionMenu()
                        Dim OptionId As Integer
                        Dim Order As Integer = 0
                        For Each Option1 As String In OptionNames
                            OptionId = Me.GetMenuOptionId(Option1, MenuOptions)
                            ' Names not found in the menu table are skipped and take no order
                            ' slot. For "A", "X", "B" with X unknown, A gets 0 and B gets 1.
                            If OptionId > 0 Then
                                'La opción existe en la tabla
                                'del menu de opciones
                                Me.InsertChild(New CLS_RibbonConfigurationInfo With {.Descripcion = Option1, .ItemType = CLS_RibbonConfigurationInfo.EItemType.LinkMenuItem, .MenuOptionId = OptionId, .Order = Order, .ParentId = GroupId, .ProgramCode = ProgramCode})
                                Order += 1
                            End If
                        Next
                    End If

                    Return True
                End If
            End If
        End Function

        ''' <summary>
        ''' Inserta la descripcion del ribbon con que se va a nombrar el grupo de vinculos de menu
        ''' </summary>
        ''' <param name="RibbonConfigurationInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function InsertChild(ByVal RibbonConfigurationInfo As CLS_RibbonConfigurationInfo) As Integer
            Return Me.ObjDataLayer.InsertChild(RibbonConfigurationInfo)
        End Function

        ''' <summary>
        ''' Inserta una grupo o una pagina de ribbon
        ''' </summary>
        ''' <param name="RibbonConfigurationInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function InsertParent(ByVal RibbonConfigurationInfo As CLS_RibbonConfigurationInfo) As Integer
            Return Me.ObjDataLayer.InsertParent(RibbonConfigurationInfo)
        End Function

        Public Function GetPageConfiguration(ByVal PageName As String, Optional ByVal ProgramCode As String = Nothing) As Object
            Return Me.ObjDataLayer.GetPageConfiguration(PageName, ProgramCode)
        End Function
        ''' <summary>
        ''' Looks up the page by program code, type, name and ParentId 0 first, and inserts only
        ''' when none is found, so calling it twice returns the same Id.
        ''' </summary>
        Public Function RibbonAddPage(ByVal PageName As String, ByVal ProgramCode As String) As Integer
            Dim RootItem As New CLS_RibbonConfigurationInfo
            With RootItem
                .Descripcion = PageName
                .ParentId = 0
                .Order = 0
                .ItemType = CLS_RibbonConfigurationInfo.EItemType.RootPage
                .ProgramCode = ProgramCode
                .Id = CInt(Me.ObjDataLayer.RibbonGetElementId(.ProgramCode, .ItemType, .Descripcion, .ParentId))
                If .Id <= 0 Then
                    .Id = InsertParent(RootItem)
                End If
            End With
            Return RootItem.Id
        End Function

        ''' <summary>
        ''' Uses the same lookup-or-insert as RibbonAddPage, keyed on the page Id. An existing group
        ''' only gets its order written when it differs from the stored value.
        ''' </summary>
        Public Function RibbonAddGroup(ByVal PageId As Integer, ByVal Order As Integer, ByVal GroupName As String, ByVal ProgramCode As String) As Integer
            Dim GroupItem As New CLS_RibbonConfigurationInfo
            With GroupItem
                .Descripcion = GroupName
                .ParentId = PageId
                .Order = Order
                .ItemType = CLS_RibbonConfigurationInfo.EItemType.GroupZone
                .ProgramCode = ProgramCode
                .Id = CInt(Me.ObjDataLayer.RibbonGetElementId(.ProgramCode, .ItemType, .Descripcion, .ParentId))
            End With
            If GroupItem.Id <= 0 Then
                'Insertar
                GroupItem.Id = InsertParent(GroupItem)
            Else
                'Se debe verificar el Orden
                Dim CurrentValue As Integer = CInt(Me.ObjDataLayer.RibbonGetFieldValue(GroupItem.Id, "Orden"))
                If GroupItem.Order <> CurrentValue Then
                    'Hay que actualizar
                    Me.ObjDataLayer.RibbonUpdateOrder(GroupItem.Id, GroupItem.Order)
                End If
            End If
            Return GroupItem.Id
        End Function

        ''' <summary>
        ''' MenuOptions must not be Nothing. The order follows list position, counting names that
        ''' already exist, so "A", "B", "C" get 0, 1 and 2 whether they are new or updated.
        ''' </summary>
        Public Sub RibbonAddItems(ByVal GroupId As Integer, ByVal MenuOptions As List(Of String), ByVal ProgramCode As String)
            Dim Order As Integer = 0
            For Each Option1 As String In MenuOptions
                Dim RibbonLinkItem As New CLS_RibbonConfigurationInfo
                With RibbonLinkItem
                    ' The menu option Id is looked up by name and program code on each pass.
                    .MenuOptionId = Me.ObjDataLayer.GetOptionMenu(Option1, ProgramCode)
                    .Descripcion = Option1
                    .ItemType = CLS_RibbonConfigurationInfo.EItemType.LinkMenuItem
                    .Order = Order
                    .ParentId = GroupId
                    .ProgramCode = ProgramCode

                    .Id = CInt(Me.ObjDataLayer.RibbonGetElementId(.ProgramCode, .ItemType, .Descripcion, .ParentId))
                End With
                ' Existing links are matched by program code, type, name and group, so an option
                ' under a different name is treated as a new link.
                If RibbonLinkItem.Id > 0 Then
                    'Verificaiones de ordenamiento
                    Dim CurrentValue As Integer = CInt(Me.ObjDataLayer.RibbonGetFieldValue(RibbonLinkItem.Id, "Orden"))
                    If RibbonLinkItem.Order <> CurrentValue Then
                        'Hay que actualizar
                        Me.ObjDataLayer.RibbonUpdateOrder(RibbonLinkItem.Id, RibbonLinkItem.Order)
                    End If
                Else
                    RibbonLinkItem.Id = Me.InsertChild(RibbonLinkItem)
                End If
                Order += 1
            Next
        End Sub

        Public Sub RibbonRemoveEmptyGroups(ByVal PageId As Integer)
            Me.ObjDataLayer.RibbonRemoveEmptyGroups(PageId)
        End Sub

        Public Sub RibbonRemoveMissingItems(ByVal GroupId As Integer, ByVal CurrentOptionsList As List(Of String))
            Me.ObjDataLayer.RibbonRemoveMissingItems(GroupId, CurrentOptionsList)
        End Sub

        Public Sub RibbonFixGroupProgramCode(ByVal PageId As Integer, ByVal ProgramCode As String)
            Me.ObjDataLayer.RibbonFixGroupProgramCode(PageId, ProgramCode)
        End Sub

        ''' <summary>
        ''' Calls RibbonRemoveMissingItems with no option list and then moves the group to order
        ''' 9999. A group that is not found is left untouched.
        ''' </summary>
        Public Sub RibbonCleanObsoleteGroup(ByVal PageId As Integer, ByVal GroupName As String, ByVal ProgramCode As String)
            Dim GroupItem As New CLS_RibbonConfigurationInfo
            With GroupItem
                .Descripcion = GroupName
                .ItemType = CLS_RibbonConfigurationInfo.EItemType.GroupZone
                .ParentId = PageId
                ' Order is not part of the lookup, so this value is used only for the update
                ' below.
                .Order = 9999
                .ProgramCode = ProgramCode

                .Id = CInt(Me.ObjDataLayer.RibbonGetElementId(.ProgramCode, .ItemType, .Descripcion, .ParentId))
            End With

            If GroupItem.Id > 0 Then
                'Existe el grupo a limpiar
                'Se eliminan las opciones fuera del rango o que ya no pertenezcan a la pagina
                Me.RibbonRemoveMissingItems(GroupItem.Id, Nothing)
                'El orden del grupo se pasa al final para que se ubique automaticamente al final del grupo
                Me.ObjDataLayer.RibbonUpdateOrder(GroupItem.Id, GroupItem.Order)
            End If
        End Sub


#End Region

    End Class
End Namespace
