Namespace eBook.BusinessLayer.DefaultBooks
    Partial Public Class CLS_CuentaContableBAL
        ''' <summary>
        ''' Each of these private constants takes its value from the Constantes member of the same
        ''' name. The class can then use the short name, and the value stays equal to the one in
        ''' Constantes on every build.
        ''' </summary>
        Private Const MINETRA_EBOOK_DEFAULTBOOK_FIELD_IconCuentaContableClaveGenerica As String = Constantes.MINETRA_EBOOK_DEFAULTBOOK_FIELD_IconCuentaContableClaveGenerica
        Private Const MINETRA_EBOOK_DEFAULTBOOK_FIELD_IconCuentaContableClaveSAT As String = Constantes.MINETRA_EBOOK_DEFAULTBOOK_FIELD_IconCuentaContableClaveSAT
        Private Const MINETRA_EBOOK_DEFAULTBOOK_FIELD_IconCuentaContableComprobante As String = Constantes.MINETRA_EBOOK_DEFAULTBOOK_FIELD_IconCuentaContableComprobante
        Private Const MINETRA_EBOOK_DEFAULTBOOK_BOOK_ActualizaNivelCuentaContable As String = Constantes.MINETRA_EBOOK_DEFAULTBOOK_BOOK_ActualizaNivelCuentaContable
        Private Const MINETRA_EBOOK_MAIN_BOOK_FIELD_NameCode As String = Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_NameCode
        Private Const MINETRA_EBOOK_MAIN_BOOK_FIELD_CodeFather As String = Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_CodeFather
        Private Const MINETRA_EBOOK_MAIN_BOOK_FIELD_CODEFATHERLEVEL As String = Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_CODEFATHERLEVEL
        Private Const MINETRA_EBOOK_MAIN_BOOK_FIELD_LEVEL As String = Constantes.MINETRA_EBOOK_MAIN_BOOK_FIELD_LEVEL
        Private Const MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Headmaster As String = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Headmaster
        Private Const MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Level As String = Constantes.MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Level
        Private Const MINETRA_EBOOK_DEFAULTBOOK_FIELD_LEVELMaxIndex As String = Constantes.MINETRA_EBOOK_DEFAULTBOOK_FIELD_LEVELMaxIndex
        Private Const MINETRA_EBOOK_MAIN_FIELD_ACCOUNT As String = Constantes.MINETRA_EBOOK_MAIN_FIELD_ACCOUNT
        Private Const MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION As String = Constantes.MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION

        ''' <summary>Levels of an account (its NivelSum): the major account is 1, the deepest subaccount 8.</summary>
        Private NotInheritable Class ENIVELACCOUNTS
            ''' <summary>
            ''' Levels run from 1 to 8 in steps of one, so level n is NIVEL_SUBCTA numbered n-1. For
            ''' example, level 5 is NIVEL_SUBCTA_IV. The top value, 8, matches the default
            ''' Nivel_Para_Resumir of 8 used by the report builders.
            ''' </summary>
            Public Const NIVEL_CTA As Short = 1
            Public Const NIVEL_SUBCTA_I As Short = 2
            Public Const NIVEL_SUBCTA_II As Short = 3
            Public Const NIVEL_SUBCTA_III As Short = 4
            Public Const NIVEL_SUBCTA_IV As Short = 5
            Public Const NIVEL_SUBCTA_V As Short = 6
            Public Const NIVEL_SUBCTA_VI As Short = 7
            Public Const NIVEL_SUBCTA_VII As Short = 8
        End Class

        ''' <summary>Kinds of automatic accounts (TipoAlta), their categories and their level.</summary>
        Private NotInheritable Class ECuentaContableFields
            ''' <summary>
            ''' CUENTA_ACREEDORA and CATEGORIA_ACREEDORA hold the same text "Acreedora", so a
            ''' comparison by value alone cannot tell the account kind from the category.
            ''' </summary>
            Public Const CUENTA_DEUDORA As String = "Deudora"
            Public Const CUENTA_ACREEDORA As String = "Acreedora"
            Public Const CUENTA_PROVEEDOR_EXT As String = "ProveedorExtranjero"
            Public Const CATEGORIA_ACREEDORA As String = "Acreedora"
            ''' <summary>
            ''' This is copied from ENIVELACCOUNTS, so it is 8 and follows any change made there.
            ''' </summary>
            Public Const NIVEL_SUBCTA_VII As Short = ENIVELACCOUNTS.NIVEL_SUBCTA_VII
        End Class

        ''' <summary>Books whose rows get an automatic account.</summary>
        Private NotInheritable Class ELibros
            ''' <summary>
            ''' CUENTA_CTAC and CLIENTES both read CLS_ClientDAL.BookName, so they always hold the
            ''' same book name. PROVEEDORES reads the supplier book name instead.
            ''' </summary>
            Public Const CUENTA_CTAC As String = eBOOK.DataLayer.DefaultBooks.CLS_ClientDAL.BookName
            Public Const CLIENTES As String = eBOOK.DataLayer.DefaultBooks.CLS_ClientDAL.BookName
            Public Const PROVEEDORES As String = eBOOK.DataLayer.DefaultBooks.CLS_SupplierDAO.BookName
        End Class

        ''' <summary>Columns of those books that name the new account.</summary>
        Private NotInheritable Class EHearderFields
            ''' <summary>
            ''' NCUENTA_CTAC and NOMBRE_PROVEEDOR both point at a RazonSocial field, one on the
            ''' client info and one on the supplier info. NOMBRE_CTAC uses the client's
            ''' NombreComercial.
            ''' </summary>
            Public Const NCUENTA_CTAC As String = EntityObjects.DefaultBooks.CLS_ClientInfo.FieldName.RazonSocial
            Public Const NOMBRE_CTAC As String = EntityObjects.DefaultBooks.CLS_ClientInfo.FieldName.NombreComercial
            Public Const NOMBRE_PROVEEDOR As String = EntityObjects.DefaultBooks.CLS_SupplierInfo.FieldName.RazonSocial
        End Class

        ''' <summary>Template field types of the account books.</summary>
        Private NotInheritable Class ControlType
            ''' <summary>
            ''' LookUp and LookUp_CheckBox both map to "COMBO", so a template field holding "COMBO"
            ''' matches both names and cannot be told apart by this value.
            ''' </summary>
            Public Const TextBox As String = "TEXTO"
            Public Const Memo As String = "TEXTOLARGO"
            Public Const LookUp As String = "COMBO"
            Public Const LookUp_CheckBox As String = "COMBO"
        End Class

        ''' <summary>
        ''' The nested class is reached as ControlFunctions.GeneralFunctions.FUNCTIONS_EXPLODE.
        ''' </summary>
        Private NotInheritable Class ControlFunctions
            Public NotInheritable Class GeneralFunctions
                ''' <summary>Documentation of the account books' structures.</summary>
                Public Const FUNCTIONS_EXPLODE As String = "Catálogo de cuentas contables"
            End Class
        End Class

        ''' <summary>
        ''' ErrorGeneric is a String.Format pattern with one slot. For example,
        ''' String.Format(ErrorGeneric, "sin datos") gives "Ocurrió un error: sin datos", and any
        ''' extra arguments are ignored.
        ''' </summary>
        Private NotInheritable Class eBookResources
            Public Const ErrorGeneric As String = "Ocurrió un error: {0}"
        End Class
    End Class
End Namespace
