Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Meses del año: an internal book of the accounting catalogues.
    ''' </summary>
    Public Class CLS_MesesBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' "Meses" serves both as the book name and as the help name in GetHelp_Meses.
        ''' </summary>
        Public Const m_BookName As String = "Meses"
        Public Const m_BookDescription As String = "Meses del año"
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' The constructor is empty, so no connection string is set here.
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
            ' The template has two text fields, Clave and Nombre. Clave is text, which is why the
            ' seed rows give it as strings.
            Return CLS_SinfCatalogBook.TextFields("Clave", "Nombre")
        End Function

        ''' <summary>
        ''' Seeds the twelve months (Clave 1 to 12) while the book is empty.
        ''' </summary>
        Public Sub InsertaRegistrosDefault()
            ' Each row array follows the column order {"Clave", "Nombre"}. For example, {"1",
            ' "Enero"} stores Clave 1 and Nombre Enero. There are twelve rows, one per month.
            CLS_SinfCatalogBook.InsertDefaultRows(m_BookName, New String() {"Clave", "Nombre"}, New Object()() {New Object() {"1", "Enero"}, New Object() {"2", "Febrero"}, New Object() {"3", "Marzo"}, New Object() {"4", "Abril"}, New Object() {"5", "Mayo"}, New Object() {"6", "Junio"}, New Object() {"7", "Julio"}, New Object() {"8", "Agosto"}, New Object() {"9", "Septiembre"}, New Object() {"10", "Octubre"}, New Object() {"11", "Noviembre"}, New Object() {"12", "Diciembre"}})
        End Sub

        ''' <summary>
        ''' Id of the help that lists the months.
        ''' </summary>
        Public Shared Function GetHelp_Meses() As Integer
            ' The method is Shared, so it needs no instance. The help is named after the book,
            ' with Clave and Nombre as its columns, and the function returns its Id.
            Return CLS_SinfCatalogBook.GetOrCreateHelp(m_BookName, m_BookName, "Clave", "Nombre")
        End Function
    End Class
End Namespace
