' Describes one ribbon item. It names its parent item, its position through Order, and its kind
' through ItemType, whose values EItemType names.
Namespace Welravia.EntityObjects
Public Class CLS_RibbonConfigurationInfo

#Region "Properties"
#Region "Field Names"
''' <summary>
''' The Description constant belongs to the property spelled Descripcion.
''' </summary>
Public Class FieldName
    Public Const Id As String = "Id"
    Public Const ParentId As String = "ParentId"
    Public Const Description As String = "Description"
    Public Const MenuOptionId As String = "MenuOptionId"
    Public Const Order As String = "Order"
    Public Const ItemType As String = "ItemType"
    Public Const ProgramCode As String = "ProgramCode"
End Class
#End Region

''' <summary>
''' ItemType values: pages (1), groups of a page (2), menu-option links (5).
''' </summary>
Public Enum EItemType
    RootPage = 1
    GroupZone = 2
    LinkMenuItem = 5
End Enum

    Public Property Id As Integer
    Public Property ParentId As Integer
    Public Property Descripcion As String
    Public Property MenuOptionId As Integer
    Public Property Order As Integer
    ''' <summary>
    ''' ItemType is a plain Integer, so it can hold values outside EItemType, such as 3 or 4.
    ''' Compare it with the enum through CType or CInt.
    ''' </summary>
    Public Property ItemType As Integer
    Public Property ProgramCode() As String 
#End Region
End Class
End Namespace
