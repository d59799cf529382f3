Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Tipos de cuenta contable: an internal book of the accounting catalogues.
    ''' </summary>
    Public Class CLS_TiposDeCuentaBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        Public Const m_BookName As String = "TiposDeCuenta"
        Public Const m_BookDescription As String = "Tipos de cuenta contable"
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
            Return CLS_SinfCatalogBook.TextFields("Clave", "Descripcion")
        End Function

        ''' <summary>
        ''' Seeds the six account types (the values 1 to 6 of an account TipoCuenta) while the book is empty.
        ''' </summary>
        Public Sub InsertaRegistrosDefault()
            CLS_SinfCatalogBook.InsertDefaultRows(m_BookName, New String() {"Clave", "Descripcion"}, New Object()() {New Object() {"1", "Activo"}, New Object() {"2", "Pasivo"}, New Object() {"3", "Capital"}, New Object() {"4", "Ingresos"}, New Object() {"5", "Costos"}, New Object() {"6", "Gastos"}})
        End Sub

        ''' <summary>
        ''' Id of the help that lists the account types.
        ''' </summary>
        Public Function GetHelp_TipoDeCuenta() As Integer
            Return CLS_SinfCatalogBook.GetOrCreateHelp(m_BookName, m_BookName, "Clave", "Descripcion")
        End Function
    End Class
End Namespace
