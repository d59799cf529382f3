Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Layouts of the files that are read into books (eLayoutConfig): the internal book with the columns
    ''' CLS_eLayoutConfig_DAL reads and writes.
    ''' </summary>
    Public Class CLS_eLayoutConfigBook
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' The name is the DAL's own BookName constant, so the book and CLS_eLayoutConfig_DAL
        ''' always refer to the same name, and renaming it in the DAL renames the book too.
        ''' </summary>
        Public Const m_BookName As String = CLS_eLayoutConfig_DAL.BookName
        Public Const m_BookDescription As String = "Configuración de layouts"
        ''' <summary>
        ''' With True, IInternalBook names the tables after m_BookName and m_BookName_Detalle, so
        ''' the tables carry the DAL's name and not a separate one.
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
                ' Per IInternalBook, a greater version makes the template be saved again, so raise
                ' this whenever the column lists in GetTemplateFieldStruct change.
                Return "1.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' The columns are passed to CLS_SinfCatalogBook.BookFields as two separate groups, the
            ' first array and the second. Each name must match a column of CLS_eLayoutConfig_DAL
            ' exactly, and a new column belongs in the group of the columns like it.
            Return CLS_SinfCatalogBook.BookFields(New String() {"Name", "Description", "FileExtention", "Separator", "EndLine", "DecimalSeparator"}, New String() {"SeparationType"})
        End Function
    End Class


    ''' <summary>
    ''' Fields of a layout (eLayoutFieldConfig): the internal book with the columns CLS_eLayoutFieldConfig_DAL
    ''' reads and writes.
    ''' </summary>
    Public Class CLS_eLayoutFieldConfigBook
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' The name comes from CLS_eLayoutFieldConfig_DAL.BookName, so this book follows the DAL's
        ''' name in the same way the layout book does.
        ''' </summary>
        Public Const m_BookName As String = CLS_eLayoutFieldConfig_DAL.BookName
        Public Const m_BookDescription As String = "Campos de los layouts"
        ''' <summary>
        ''' With True, the tables are named after m_BookName, as for the layout book.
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
                ' Raise this when the lists in GetTemplateFieldStruct change, so the stored
                ' template is saved again.
                Return "1.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' ValueLenght is kept as spelled, because the names must match the DAL's columns
            ' letter for letter. A corrected spelling would name a column the DAL does not use.
            Return CLS_SinfCatalogBook.BookFields(New String() {"FieldName"}, New String() {"eLayoutBookConfigId", "ValueIndex", "ValueLenght", "IsMandatory"})
        End Function
    End Class


    ''' <summary>
    ''' Checks of a layout's field (eLayoutFieldValidation): the internal book with the columns
    ''' CLS_eLayoutFieldValidation_DAL reads and writes.
    ''' </summary>
    Public Class CLS_eLayoutFieldValidationBook
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' The name comes from CLS_eLayoutFieldValidation_DAL.BookName, so book and DAL share one
        ''' name.
        ''' </summary>
        Public Const m_BookName As String = CLS_eLayoutFieldValidation_DAL.BookName
        Public Const m_BookDescription As String = "Validaciones de los campos de los layouts"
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
                ' Raise this when the lists below change, so the template is saved again.
                Return "1.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' The same two-group call as the other layout books. MessageAlert, ComparatorValue and
            ' Regex go in the first group, and the other three columns go in the second.
            Return CLS_SinfCatalogBook.BookFields(New String() {"MessageAlert", "ComparatorValue", "Regex"}, New String() {"eLayoutFieldConfigId", "LevelRisk", "ComparatorType"})
        End Function
    End Class
End Namespace
