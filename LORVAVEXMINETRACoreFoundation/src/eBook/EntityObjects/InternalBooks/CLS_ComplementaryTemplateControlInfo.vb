Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' A control added to a template's form that shows data of another book, view or report
''' (table coen_compcontrols_bd), with the fields that link it to the template's prompts.
''' </summary>
Public Class CLS_ComplementaryTemplateControlInfo
    Public Const Column_Id As String = "id"
    Public Const Column_Name As String = "name"
    Public Const Column_Caption As String = "caption"
    Public Const Column_ControlType As String = "control_type"
    Public Const Column_CoordX As String = "coord_x"
    Public Const Column_CoordY As String = "coord_y"
    Public Const Column_TemplateId As String = "template_id"
    Public Const Column_PageIndex As String = "page_index"
    Public Const Column_Height As String = "height"
    Public Const Column_Width As String = "width"
    Public Const Column_SourceType As String = "source_type"
    Public Const Column_SourceId As String = "source_id"
    Public Const Column_TabIndex As String = "tabindex"

    Public Enum eTemplateComplementaryControlTypes
        None = 0
    End Enum

    ''' <summary>Kind of object whose data the control shows.</summary>
    Public Enum eControlSourceTypes
        Book = 0
        View = 1
        Report = 2
    End Enum

    Public Property Id As Integer
    Public Property Name As String = String.Empty
    Public Property Caption As String = String.Empty
    Public Property ControlType As eTemplateComplementaryControlTypes
    Public Property CoordX As Short
    Public Property CoordY As Short
    Public Property TemplateId As Integer
    Public Property PageIndex As Short
    Public Property Height As Short
    Public Property Width As Short
    Public Property SourceType As eControlSourceTypes
    Public Property SourceId As Integer
    Public Property TabIndex As Integer
    Public Property Relations As List(Of CLS_ComplementaryTemplateControlRelationInfo)
End Class
End Namespace
