Namespace eBOOK.DataLayer
    Partial Public Class CLS_Book_Document
        ''' <summary>
        ''' Nombre de la tabla de propiedades (campo, valor) de un documento.
        ''' </summary>
        Public Const Column_Book_Document_DocProperties As String = "DocProperties"
    End Class
End Namespace
