Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Claves de búsqueda: an internal book of the accounting catalogues.
    ''' </summary>
    Public Class CLS_ClaveBusquedaBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        Public Const m_BookName As String = "ClaveBusqueda"
        Public Const m_BookDescription As String = "Claves de búsqueda"
        ''' <summary>
        ''' FixedHeaderTable returns this value, so the book keeps its table name.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' Shared, so a caller can get the book name without an instance; it returns the same
        ''' constant as BookName.
        ''' </summary>
        Public Shared Function getBookName() As String
            Return m_BookName
        End Function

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
                ' The version is a literal here, not a constant as in the directory-configuration
                ' book.
                Return "1.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' The template has just two text fields, named by the column names passed here.
            Return CLS_SinfCatalogBook.TextFields("Clave", "Descripcion")
        End Function

        ''' <summary>
        ''' The search keys have no default rows: the users enter them.
        ''' </summary>
        Public Sub InsertaRegistrosDefault()
            ' The column names must match those in GetTemplateFieldStruct; with an empty row array
            ' there is nothing to insert.
            CLS_SinfCatalogBook.InsertDefaultRows(m_BookName, New String() {"Clave", "Descripcion"}, New Object()() {})
        End Sub
    End Class
End Namespace
