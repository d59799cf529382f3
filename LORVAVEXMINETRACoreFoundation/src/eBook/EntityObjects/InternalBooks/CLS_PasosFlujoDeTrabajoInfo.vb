' Describes one step of a workflow cycle as a plain data record, with FieldNames giving the column
' name for each property.
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_PasosFlujoDeTrabajoInfo
        Public Class FieldNames
            ''' <summary>
            ''' Id reads from the "Num_Doc" column, the only constant whose value differs from its
            ''' member name.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const IdCiclo As String = "IdCiclo"
            Public Const ClavePaso As String = "ClavePaso"
            Public Const Nombre As String = "Nombre"
            Public Const Descripcion As String = "Descripcion"
            Public Const OrdenDelPaso As String = "OrdenDelPaso"
            Public Const PermiteImportarDocto As String = "PermiteImportarDocto"
            Public Const DigitalizaParaFirmar As String = "DigitalizaParaFirmar" 'Indica si debe estar disponible el botón "Digitalizar para firmar"
        End Class

        Public Property Id As Integer

        ''' <summary>
        ''' IdCiclo is a String, unlike the Integer Id, and like ClavePaso, Nombre and Descripcion
        ''' it has no initializer, so it starts as Nothing.
        ''' </summary>
        Public Property IdCiclo As String

        Public Property ClavePaso As String

        Public Property Nombre As String

        Public Property Descripcion As String

        Public Property OrdenDelPaso As Integer

        Public Property PermiteImportarDocto As Boolean

        Public Property DigitalizaParaFirmar As Boolean

    End Class
End Namespace
