' Holds a department key and description as two unchecked string properties, both Nothing until
' set.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_DepartamentoInfo
    Private _CveDepartamento As String
    Private _Descripcion As String

    Property CveDepartamento As String
        Get
            Return _CveDepartamento
        End Get
        Set(value As String)
            _CveDepartamento = value
        End Set
    End Property
    Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(value As String)
            _Descripcion = value
        End Set
    End Property
    ''' <summary>
    ''' Named FieldNames rather than FieldName, and it holds only the CveDepartamento constant.
    ''' </summary>
    Public Class FieldNames
        Public Const CveDepartamento As String = "CveDepartamento"
    End Class
End Class
End Namespace
