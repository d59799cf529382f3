Namespace Components
    ''' <summary>
    ''' Gives the index, in the column's ImageList, of the icon to paint for a row of the grid
    ''' (Controls.CLS_ICON_COLUMN).
    ''' </summary>
    Public Delegate Function delegateGetIconIndexForRow(ByVal rowNum As Integer) As Integer
End Namespace
