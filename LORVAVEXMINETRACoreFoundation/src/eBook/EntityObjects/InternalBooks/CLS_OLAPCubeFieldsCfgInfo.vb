' Holds one field of an OLAP cube layout as a plain data record. The nested FieldNames class keeps
' a column-name string for each property; Id's string is "num_doc" rather than its member name.
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_OLAPCubeFieldsCfgInfo


        Public Class FieldNames
            Public Const Id As String = "num_doc"
            Public Const OLAPCubeId As String = "OLAPCubeId"
            Public Const FieldName As String = "fieldname"
            Public Const Caption As String = "caption"
            Public Const Width As String = "width"
            Public Const formatString As String = "formatString"
            Public Const formatType As String = "formatType"
            Public Const area As String = "area"
        End Class


        Public Property Id As Integer
        Public Property OLAPCubeId As Integer
        Public Property FieldName As String = String.Empty
        Public Property Caption As String = String.Empty
        ''' <summary>
        ''' New instances report a width of 112 until another value is assigned.
        ''' </summary>
        Public Property Width As Integer = 112
        Public Property formatString As String = String.Empty
        Public Property formatType As Integer
        Public Property area As Integer
    End Class
End Namespace
