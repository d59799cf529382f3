Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Ayudas de los tableros: an internal book of the accounting catalogues.
    ''' </summary>
    Public Class CLS_AyudaTablerosCrystalBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' The constant is Public and Const, so other code can name the book without an instance.
        ''' </summary>
        Public Const m_BookName As String = "AyudaTablerosCrystal"
        Public Const m_BookDescription As String = "Ayudas de los tableros"
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' Takes no arguments and does nothing beyond the implicit base constructor call.
        ''' </summary>
        Public Sub New()
        End Sub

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
                Return "1.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' Three text fields; the same three names, in the same order, are the column list
            ' given to InsertDefaultRows, so a field added here must also be added there.
            Return CLS_SinfCatalogBook.TextFields("Ayuda", "Descripcion", "idfiltro")
        End Function

        ''' <summary>
        ''' The dashboard helps have no default rows: each dashboard filter brings its own.
        ''' </summary>
        Public Sub InsertaRegistrosDefault()
            ' The row array is empty, so InsertDefaultRows receives the column names but no row to
            ' seed.
            CLS_SinfCatalogBook.InsertDefaultRows(m_BookName, New String() {"Ayuda", "Descripcion", "idfiltro"}, New Object()() {})
        End Sub

        ''' <summary>
        ''' The helps of one dashboard filter (Id, Valor).
        ''' </summary>
        Public Shared Function GetSimpleHelpTable(ByVal idfiltro As Integer) As DataTable
            ' Shared, so it needs no instance of the book; the filter Id goes unchanged to the
            ' data layer, and its table is returned as is, with no filtering here.
            Return DataLayer.InternalBooks.CLS_AyudaTableroslCrystalDAL.GetSimpleHelpTable(idfiltro)
        End Function
    End Class
End Namespace
