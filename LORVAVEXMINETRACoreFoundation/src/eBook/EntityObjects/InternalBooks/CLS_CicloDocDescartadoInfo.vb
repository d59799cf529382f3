' Holds one row linking a document id and a book id, keyed by the NUM_DOC column. FieldName lists
' the columns, and the three Integer properties carry the values.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_CicloDocDescartadoInfo

#Region "[Fields & Constants]"
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"

        Public Const IdDocumento As String = "IdDocumento"

        Public Const BookId As String = "BookId"

    End Class

#End Region

#Region "[Enums]"
#End Region

#Region "[Properties]"

    Public Property Id As Integer

    Public Property IdDocumento As Integer

    Public Property BookId As Integer

#End Region


End Class
End Namespace
