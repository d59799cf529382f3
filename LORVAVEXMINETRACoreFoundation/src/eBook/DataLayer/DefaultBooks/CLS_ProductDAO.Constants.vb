Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook
    ''' <summary>Column names of the products book (CLS_ProductInfo.FieldName).</summary>
    Public NotInheritable Class Constants
        ''' <summary>
        ''' Each constant copies its column name from CLS_ProductInfo.FieldName, so a rename there
        ''' reaches every filter built from these names; note that Tax maps to the Taxes field.
        ''' </summary>
        Public Class Fields
            Public Const Id As String = CLS_ProductInfo.FieldName.Id
            Public Const Code As String = CLS_ProductInfo.FieldName.Code
            Public Const Name As String = CLS_ProductInfo.FieldName.Name
            Public Const Description As String = CLS_ProductInfo.FieldName.Description
            Public Const CategoryId As String = CLS_ProductInfo.FieldName.CategoryId
            Public Const Price As String = CLS_ProductInfo.FieldName.Price
            Public Const Tax As String = CLS_ProductInfo.FieldName.Taxes
            Public Const CurrencyId As String = CLS_ProductInfo.FieldName.CurrencyId
            Public Const BarCode As String = CLS_ProductInfo.FieldName.BarCode
            Public Const MeasureUnit As String = CLS_ProductInfo.FieldName.MeasureUnit
            Public Const AccountNumber As String = CLS_ProductInfo.FieldName.AccountNumber
            Public Const FactorConversion As String = CLS_ProductInfo.FieldName.FactorConversion
            Public Const ClaveIngrediente As String = CLS_ProductInfo.FieldName.ClaveIngrediente
            Public Const RazonSocialProveedor As String = CLS_ProductInfo.FieldName.RazonSocialProveedor
            Public Const RFCProveedor As String = CLS_ProductInfo.FieldName.RFCProveedor
            Public Const PrecioMinimo As String = CLS_ProductInfo.FieldName.PrecioMinimo
            Public Const PrecioMaximo As String = CLS_ProductInfo.FieldName.PrecioMaximo
            Public Const IEPS As String = CLS_ProductInfo.FieldName.IEPS
            Public Const AfectaExistencia As String = CLS_ProductInfo.FieldName.AfectaExistencia
            Public Const ClaveProdServ As String = CLS_ProductInfo.FieldName.ClaveProdServ
            Public Const ClaveUnidad As String = CLS_ProductInfo.FieldName.ClaveUnidad
            Public Const Descuento As String = CLS_ProductInfo.FieldName.Descuento
            Public Const ValidaCtaContable As String = CLS_ProductInfo.FieldName.ValidaCtaContable
        End Class
    End Class
End Namespace

Namespace eBOOK.DataLayer.DefaultBooks
    Partial Public Class CLS_ProductDAO
        ''' <summary>
        ''' Inheriting the public Fields class lets code inside CLS_ProductDAO write Fields.Name and
        ''' the like without the eBook.Constants prefix, and adds no members of its own.
        ''' </summary>
        Private Class Fields
            Inherits eBook.Constants.Fields
        End Class

        ''' <summary>
        ''' The category book name comes from CLS_ProductCategoryDAO.BookName, so both classes
        ''' always refer to the same book.
        ''' </summary>
        Private NotInheritable Class CategoryDAO
            Public Const BookName As String = CLS_ProductCategoryDAO.BookName
        End Class

        ''' <summary>
        ''' The currency book is named by a literal here, not by another class's constant.
        ''' </summary>
        Private NotInheritable Class CurrencyDAO
            Public Const BookName As String = "eCurrency"
        End Class

        ''' <summary>
        ''' The separator keeps its surrounding spaces, so joined clauses read "a = 1 AND b = 2"
        ''' without further padding.
        ''' </summary>
        Private Const TextSearchIN As String = " AND "
        ''' <summary>
        ''' A NULL in ELIMINADO counts as 0, so rows whose flag was never set stay visible and only
        ''' rows flagged non-zero are left out.
        ''' </summary>
        Private Const CodeMyBehaviorFilter As String = "ISNULL(ELIMINADO, 0) = 0"
        ''' <summary>
        ''' String.Format slots are {0} the table, {1} the WHERE condition and {2} the ORDER BY
        ''' column.
        ''' </summary>
        Private Const FindByQueryPattern As String = "SELECT * FROM {0} WHERE {1} ORDER BY {2}"
        ''' <summary>
        ''' The Id column name is fixed into the pattern when it is compiled, leaving only the value
        ''' open, e.g. formatting with 5 gives "&lt;Id column&gt; = 5".
        ''' </summary>
        Private Const CodeFilterPattern As String = eBook.Constants.Fields.Id & " = {0}"
        ''' <summary>
        ''' Text values are placed between single quotes; the LIKE pattern also wraps the value in
        ''' %, so "ab" matches any value that contains "ab".
        ''' </summary>
        Private Const EqualsFilterPattern As String = "{0} = '{1}'"
        Private Const LikeFilterPattern As String = "{0} LIKE '%{1}%'"
        ''' <summary>
        ''' {1} takes an already-joined list; myFileFilterPattern quotes one item of that list, e.g.
        ''' "'X1','X2'".
        ''' </summary>
        Private Const InFilterPattern As String = "{0} IN ({1})"
        Private Const myFileFilterPattern As String = "'{0}'"
        ''' <summary>{0} code, {1} name, {2} category id, {3} table.</summary>
        Private Const SimplePSAyudaPattern As String = "SELECT {0}, {1}, {2} FROM {3} WHERE ISNULL(ELIMINADO, 0) = 0 ORDER BY {1}"
        ''' <summary>
        ''' Spanish user messages; {0} is the book name, or the error text for the CSV update
        ''' message.
        ''' </summary>
        Private Const TheHeaderTableCantBeDisplayed As String = "No se encontró la tabla del libro {0}."
        Private Const MyBook_ProductCSVUpdateDoneWithError As String = "La actualización de productos desde el archivo terminó con errores: {0}"
        Private Const ProductCSVIndexsUpdateDoneWithError As String = "No se pudieron actualizar los índices del libro {0}."
    End Class
End Namespace
