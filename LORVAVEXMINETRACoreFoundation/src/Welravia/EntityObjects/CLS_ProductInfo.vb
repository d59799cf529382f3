' Holds a version record. Its field-name constants sit at class level instead of in a nested
' FieldName class.
Namespace Welravia.EntityObjects
Public Class CLS_ProductInfo

    ''' <summary>
    ''' ProductVersion is a compile-time constant, separate from the WelraviaVersion instance
    ''' property.
    ''' </summary>
    Public Const ProductVersion As String = "5.1.0.31"

#Region "Field Names"
    Public Const Field_Id As String = "Id"
    Public Const Field_WelraviaVersion As String = "WelraviaVersion"

#End Region

    Public Property Id As Long
    Public Property WelraviaVersion As String = String.Empty

    Public Sub New()
        ' Assigning "" repeats the String.Empty initializer, so a new instance has an empty
        ' WelraviaVersion either way.
        WelraviaVersion = ""
    End Sub
End Class
End Namespace
