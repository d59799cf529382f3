Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' Products (eProduct): the book CLS_ProductDAO reads and writes, defined as the internal books are,
    ''' with the DAO's columns (CLS_ProductInfo.FieldName; its Id is the book's NUM_DOC).
    ''' </summary>
    Public Class CLS_ProductBook
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' The name comes from CLS_ProductDAO.BookName, so the registered book and the book the DAO
        ''' reads and writes cannot drift apart. The BookName property returns this constant.
        ''' </summary>
        Public Const m_BookName As String = CLS_ProductDAO.BookName
        Public Const m_BookDescription As String = "Productos"
        ''' <summary>
        ''' FixedHeaderTable returns this value. The m_ constants are Public, so other code can read
        ''' them without an instance.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return m_BookName
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return m_BookDescription
            End Get
        End Property

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                ' The version is a literal with no constant behind it, unlike the name and the
                ' description.
                Return "1.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' The four arguments are column-name groups, in the positions
            ' CLS_SinfCatalogBook.BookFields defines. The third group is passed as Nothing, so no
            ' columns are given for it. The names follow the product columns that the class
            ' comment ties to CLS_ProductDAO.
            Return CLS_SinfCatalogBook.BookFields(New String() {"Clave", "Descripcion", "DescripcionLarga", "CveCtaContable", "CodigoProducto", "Medida", "factor_con",
                                                                "Cve_Ingred", "AfectaExistencia", "ClaveProdServ", "ClaveUnidad", "Descuento"},
                                                  New String() {"IdCategoria", "IdMoneda", "ValidaCtaContable"}, Nothing,
                                                  New String() {"ValorUnitario", "Impuesto", "PrecioMinimo", "PrecioMaximo", "IEPS"})
        End Function
    End Class
End Namespace
