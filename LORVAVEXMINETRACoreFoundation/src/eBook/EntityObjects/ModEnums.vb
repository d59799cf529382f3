Namespace eBook.EntityObjects
    ''' <summary>
    ''' Nombres de los libros de catálogos y de sus campos.
    ''' </summary>
    Public Module ModEnums
        ''' <summary>
        ''' The nested classes build a path to each name, for example
        ''' Catalogos.Facturak.CuentaPago.BookName, and a book's column names sit in its Fields
        ''' class.
        ''' </summary>
        Public Class Catalogos
            Public Class Facturak
                Public Class CuentaPago
                    Public Const BookName As String = "RecepcionPagosCuenta"
                    Public Class Fields
                        ''' <summary>
                        ''' Column CuentaM of the RecepcionPagosCuenta book.
                        ''' </summary>
                        Public Const CuentaM As String = "CuentaM"
                    End Class
                End Class
                Public Class Comprobante
                    ''' <summary>
                    ''' Comprobante has no Fields class, only its book name.
                    ''' </summary>
                    Public Const BookName As String = "Comprobante"
                End Class
            End Class
        End Class
    End Module
End Namespace
