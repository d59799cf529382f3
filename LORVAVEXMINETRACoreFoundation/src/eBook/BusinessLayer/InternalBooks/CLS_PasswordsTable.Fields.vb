Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ' The password-table book: its name, fields (the columns of CLS_TabPassBook), the columns of
    ' the system's users it copies (USUARIO), its helps and messages.
    Partial Public Class CLS_PasswordsTable
        ''' <summary>
        ''' Bound to CLS_TabPassBook.BookName, so this book and CLS_TabPassBook always carry the
        ''' same name, and renaming it there renames it here.
        ''' </summary>
        Private Const bUsuario_ConTabPwd As String = CLS_TabPassBook.BookName
        ''' <summary>
        ''' This is a separate literal from dDesHelpTable, even though both hold the same text.
        ''' Editing one does not change the other.
        ''' </summary>
        Private Const bTabPassBook As String = "Usuarios con tabla de contraseñas"
        Private Const bTabPassVersion As String = "1.0"

        ''' <summary>
        ''' ctWord and ctText both hold "TEXTO", the text field type code that
        ''' CLS_SinfCatalogBook.BookFields also writes into FieldType.
        ''' </summary>
        Private Const ctWord As String = "TEXTO"
        Private Const ctText As String = "TEXTO"

        ''' <summary>
        ''' Every cn field name below comes from CLS_TabPassInfo.FieldNames, so these names follow
        ''' that class. Go by the value, not the constant name: cnInicPWs holds Codigo, cnNombreTab
        ''' holds Usar_Email and cnEmpresa holds Puesto.
        ''' </summary>
        Private Const cnTabPassId As String = CLS_TabPassInfo.FieldNames.TabPass_Id
        Private Const cnInic As String = CLS_TabPassInfo.FieldNames.InicPw
        Private Const cnDESCR As String = CLS_TabPassInfo.FieldNames.NombrePw
        Private Const cnEmail As String = CLS_TabPassInfo.FieldNames.Email
        Private Const cnIdJefe As String = CLS_TabPassInfo.FieldNames.IdJefe
        Private Const cnInicPWs As String = CLS_TabPassInfo.FieldNames.Codigo
        Private Const cnNombreTab As String = CLS_TabPassInfo.FieldNames.Usar_Email
        Private Const cnEmpresa As String = CLS_TabPassInfo.FieldNames.Puesto
        Private Const cnNIVEL As String = CLS_TabPassInfo.FieldNames.Nivel
        ''' <summary>The login: field of this book and column of USUARIO.</summary>
        Private Const cnUsuario As String = CLS_TabPassInfo.FieldNames.Login

        ''' <summary>
        ''' These are plain display captions, not derived from the field-name constants above.
        ''' Accents such as the one in "Código" are part of the text.
        ''' </summary>
        Private Const cnCODIGO As String = "Usuario"
        Private Const cnIniciales As String = "Iniciales"
        Private Const cnDescripcion As String = "Nombre"
        Private Const cnMail As String = "Correo"
        Private Const cnJefe As String = "Jefe"
        Private Const cnDefult As String = "Código"
        Private Const cnVersion As String = "Usa correo"
        Private Const cnDesEmpresa As String = "Puesto"
        Private Const cnDesNivel As String = "Nivel"

        ' Columns of USUARIO (CLS_USUARIO.GetAllUsuario_).
        Private Const Cn_Login As String = "LOGIN"
        ''' <summary>
        ''' The USUARIO column names are spelled exactly as listed, including the mixed case of
        ''' IdJefe and UseEmail.
        ''' </summary>
        Private Const Cn_Codigo As String = "CODIGO"
        Private Const Cn_Email As String = "EMAIL"
        Private Const Cn_IdJefe As String = "IdJefe"
        Private Const Cn_InicPw As String = "INICIALES"
        Private Const Cn_Nivel As String = "NIVEL"
        Private Const Cn_NombrePw As String = "NOMBRE"
        Private Const Cn_Puesto As String = "PUESTO"
        Private Const Cn_Usar_Email As String = "UseEmail"

        Private Const dDesHelpTable As String = "Usuarios con tabla de contraseñas"
        Private Const dDescpTabPassByName As String = "Usuarios con tabla de contraseñas por nombre"
        Private Const dDescpTabPassByInitials As String = "Usuarios con tabla de contraseñas por iniciales"
        ''' <summary>
        ''' The {0} placeholder is filled through String.Format. This matches the "BOOK_" &amp; Id
        ''' code that CLS_SinfCatalogBook.GetOrCreateHelp gives a help; for example, a book Id of 12
        ''' gives "BOOK_12".
        ''' </summary>
        Private Const dSelectFromTabPassByName As String = "BOOK_{0}"
        ''' <summary>
        ''' Takes the error text through the {0} placeholder.
        ''' </summary>
        Private Const dErrGetHelpTab As String = "Error al obtener la ayuda de usuarios: {0}"
        ''' <summary>
        ''' This message and dfErr end with ": ", so the detail is appended by concatenation rather
        ''' than through a format placeholder.
        ''' </summary>
        Private Const Cn_ErrGetPwdTable As String = "Error al actualizar la tabla de contraseñas: "
        Private Const dfErr As String = "Error en la plantilla de la tabla de contraseñas: "
    End Class
End Namespace
