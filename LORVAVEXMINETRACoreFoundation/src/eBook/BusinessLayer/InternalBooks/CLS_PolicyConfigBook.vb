Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Policy capture configurations (dbCONF_CAPTURAS): the internal book with the columns
    ''' CLS_PolicyDAL reads and writes (CLS_PolicyConfigInfo.FieldName; its Id is the book's NUM_DOC).
    ''' </summary>
    Public Class CLS_PolicyConfigBook
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Bound to CLS_PolicyDAL.BookName, so the book and its data layer always share one name.
        ''' </summary>
        Public Const m_BookName As String = CLS_PolicyDAL.BookName
        Public Const m_BookDescription As String = "Configuración de captura de pólizas"
        ''' <summary>
        ''' Returned by FixedHeaderTable, so that property is always True for this book.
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
                ' Version is a literal here rather than a constant, so it is not shared with other
                ' members.
                Return "1.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        ''' <summary>
        ''' A new collection is built on each call. CLS_SinfCatalogBook.BookFields places the three
        ''' text fields (Code, Name, Status) first, and only these are mandatory. The six number
        ''' fields follow, including the literal FOLIO and IDCONFIG, with no date or decimal fields.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' The ninth field, IDCONFIG at index 8, gets BaseField 9, Y = 5 + 20*8 = 165 and
            ' TabIndex 32. Every field has Length 250.
            Return CLS_SinfCatalogBook.BookFields(New String() {CLS_PolicyConfigInfo.FieldName.Code, CLS_PolicyConfigInfo.FieldName.Name, CLS_PolicyConfigInfo.FieldName.Status},
                                                  New String() {CLS_PolicyConfigInfo.FieldName.BookId, CLS_PolicyConfigInfo.FieldName.TemplateId, CLS_PolicyConfigInfo.FieldName.ActualFolio,
                                                                CLS_PolicyConfigInfo.FieldName.AccountingSystemId, "FOLIO", "IDCONFIG"})
        End Function
    End Class
End Namespace
