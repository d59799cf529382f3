Namespace eBook.My.Resources
    ''' <summary>
    ''' Textos del eBook (eBook.My.Resources) guardados en el .resx de CoreFoundation con el prefijo "eBook_".
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Friend ReadOnly Property ErrM_PO_Invalid_BooksInfo() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("eBook_ErrM_PO_Invalid_BooksInfo", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
    End Module

    ''' <summary>
    ''' Nombres de los libros por omisión.
    ''' </summary>
    Friend Class Common
        Friend Shared ReadOnly Property NameBook_Country() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("eBook_Common_NameBook_Country", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property NameBook_State() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("eBook_Common_NameBook_State", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property NameBook_Client() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("eBook_Common_NameBook_Client", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
    End Class
End Namespace
