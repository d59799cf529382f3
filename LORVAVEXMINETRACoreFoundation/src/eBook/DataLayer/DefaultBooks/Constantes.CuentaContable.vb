''' <summary>
''' Books, fields and messages of the accounting catalogue (eCuentaContable and its trees).
''' </summary>
Partial Public Class Constantes
    ''' <summary>
    ''' Catalogue book, its tree configuration code and title; the tree links each account to its
    ''' parent through IdCuentaPadre.
    ''' </summary>
    Public Const MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA As String = "eCuentaContable"
    Public Const MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA_TREECONFIG_CODE As String = "eCuentaContable_Arbol"
    Public Const MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA_TREECONFIG_TITTLE As String = "Catálogo de cuentas"
    Public Const MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA_TREECONFIG_PARENTFIELD As String = "IdCuentaPadre"
    ''' <summary>Filters of the catalogue dataset: every account, or the accounts of one type (the type number follows).</summary>
    Public Const MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA_TablaElementosDefault As String = "ISNULL(ELIMINADO, 0) = 0"
    ''' <summary>
    ''' Ends with "= " so the caller appends the type number directly, e.g. adding "2" gives
    ''' "ISNULL(ELIMINADO, 0) = 0 AND TipoCuenta = 2".
    ''' </summary>
    Public Const MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_COA_TablaElementosPorTipoDeCuenta As String = "ISNULL(ELIMINADO, 0) = 0 AND TipoCuenta = "
    ''' <summary>
    ''' Cash-flow catalogue and its tree, built the same way as the accounting catalogue.
    ''' </summary>
    Public Const MINETRA_EBOOK_DEFAULTBOOK_FLUJOEFECTIVO_COA As String = "eCuentaFlujo"
    Public Const MINETRA_EBOOK_DEFAULTBOOK_FLUJOEFECTIVO_COA_TREECONFIG_CODE As String = "eCuentaFlujo_Arbol"
    Public Const MINETRA_EBOOK_DEFAULTBOOK_FLUJOEFECTIVO_COA_TREECONFIG_TITTLE As String = "Flujo de efectivo"
    Public Const MINETRA_EBOOK_DEFAULTBOOK_CATALOGOAGRUPADOR_DEL_SAT As String = "eCatalogoAgrupadorSAT"
    Public Const MINETRA_EBOOK_DEFAULTBOOK_ACCOUNTSAT_FIELD_CodigoAgrupador As String = "CodigoAgrupador"
    ''' <summary>
    ''' Several names share one column: CodeFatherLevel and Headmaster are both "CveCtaMayor", LEVEL
    ''' and Level are both "NivelSum", and CodeFather equals the tree's parent field.
    ''' </summary>
    Public Const MINETRA_EBOOK_MAIN_BOOK_FIELD_ACUMULABLE As String = "Acumulable"
    Public Const MINETRA_EBOOK_MAIN_BOOK_FIELD_NameCode As String = "CveCtaContable"
    Public Const MINETRA_EBOOK_MAIN_BOOK_FIELD_NAME As String = "Descripcion"
    Public Const MINETRA_EBOOK_MAIN_BOOK_FIELD_CodeFather As String = "IdCuentaPadre"
    Public Const MINETRA_EBOOK_MAIN_BOOK_FIELD_CODEFATHERLEVEL As String = "CveCtaMayor"
    Public Const MINETRA_EBOOK_MAIN_BOOK_FIELD_LEVEL As String = "NivelSum"
    Public Const MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Headmaster As String = "CveCtaMayor"
    Public Const MINETRA_EBOOK_DEFAULTBOOK_CONTABLE_FIELD_Level As String = "NivelSum"
    ''' <summary>
    ''' Kept as text so it can be joined to the level prefixes, e.g. "Nivel" &amp; "8" gives the
    ''' last level column, Nivel8.
    ''' </summary>
    Public Const MINETRA_EBOOK_DEFAULTBOOK_FIELD_LEVELMaxIndex As String = "8"
    ''' <summary>Prefixes of the level columns Nivel1..8 and TextoNivel1..8.</summary>
    Public Const MINETRA_EBOOK_MAIN_FIELD_ACCOUNT As String = "Nivel"
    Public Const MINETRA_EBOOK_MAIN_FIELD_ACCOUNTDESCRIPTION As String = "TextoNivel"
    ''' <summary>Icons of the account form's fields (CLS_CuentaContableBAL.DownloadPhoto).</summary>
    Public Const MINETRA_EBOOK_DEFAULTBOOK_FIELD_IconCuentaContableClaveGenerica As String = "ClaveGenerica"
    Public Const MINETRA_EBOOK_DEFAULTBOOK_FIELD_IconCuentaContableClaveSAT As String = "ClaveSAT"
    Public Const MINETRA_EBOOK_DEFAULTBOOK_FIELD_IconCuentaContableComprobante As String = "Comprobante"
    ''' <summary>
    ''' Book name of the level-update routine for accounts.
    ''' </summary>
    Public Const MINETRA_EBOOK_DEFAULTBOOK_BOOK_ActualizaNivelCuentaContable As String = "Sys_ActualizaNivelesCuenta"
    ''' <summary>
    ''' Error messages; {0} takes the book name or the save error text.
    ''' </summary>
    Public Const ErrorLibreriaBase_NoFoundBook As String = "No se encontró el libro {0}."
    Public Const ErrorLibreriaBase_NoFoundItem As String = "No se encontró el registro."
    Public Const ErrorLibreriaBase_NoFoundRows As String = "El libro no tiene registros."
    Public Const ErrorLibreriaGeneral_SaveBook As String = "Error al guardar en el libro: {0}"
End Class
