Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' A book defined in code. CLS_InternalBook_StructVerification creates every public class that
    ''' implements it and makes sure its template, book and tables exist.
    ''' </summary>
    Public Interface IInternalBook
        ''' <summary>Name of the book (and of its tables when FixedHeaderTable is True).</summary>
        ReadOnly Property BookName As String
        ReadOnly Property BookDescription As String
        ''' <summary>Template version; a greater (or empty) version re-saves the template.</summary>
        ReadOnly Property Version As String
        ''' <summary>True: the tables are named BookName and BookName_Detalle.</summary>
        ReadOnly Property FixedHeaderTable As Boolean
        Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
    End Interface
End Namespace
