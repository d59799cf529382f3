Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Años: an internal book of the accounting catalogues.
    ''' </summary>
    Public Class CLS_AniosBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        Public Const m_BookName As String = "Anios"
        Public Const m_BookDescription As String = "Años"
        Public Const m_FixedTableName As Boolean = True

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
            Return CLS_SinfCatalogBook.TextFields("Nombre")
        End Function

        ''' <summary>
        ''' Seeds the years from 2000 to ten years after the current one while the book is empty.
        ''' </summary>
        Public Sub InsertaRegistrosDefault()
            CLS_SinfCatalogBook.InsertDefaultRows(m_BookName, New String() {"Nombre"}, Enumerable.Range(2000, Now.Year - 2000 + 11).Select(Function(y) New Object() {y.ToString}))
        End Sub

        ''' <summary>
        ''' Id of the help that lists the years.
        ''' </summary>
        Public Shared Function GetHelp_Anios() As Integer
            Return CLS_SinfCatalogBook.GetOrCreateHelp(m_BookName, m_BookName, "Nombre", "Nombre")
        End Function
    End Class
End Namespace
