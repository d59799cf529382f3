Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Project variables (iProjectVariables): the internal book that CLS_ProjectVariableBAL saves into
    ''' through CLS_ProjectVariableDAL, with the columns of CLS_ProjectVariableInfo.DBFieldName (its Id
    ''' is the book's NUM_DOC). CLS_ProjectVariableBAL itself is the help book SettingHelp.
    ''' </summary>
    Public Class CLS_ProjectVariableBook
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Bound to CLS_ProjectVariableDAL.BookName, so the book and the DAL that
        ''' CLS_ProjectVariableBAL saves through always share one name.
        ''' </summary>
        Public Const m_BookName As String = CLS_ProjectVariableDAL.BookName
        Public Const m_BookDescription As String = "Variables de proyecto"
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
                Return "1.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        ''' <summary>
        ''' BookFields takes eight text fields, all mandatory, then NumeroValue as the only NUMERO
        ''' field and FechaValue as the only FECHA field. No decimal list is passed.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' Tracing BookFields, FirstDecimal = 10. NumeroValue at index 8 falls below 8 + 1 = 9,
            ' so it becomes NUMERO. FechaValue at index 9 falls below 10, so it becomes FECHA, at
            ' Y = 5 + 180 = 185 with TabIndex 36.
            Return CLS_SinfCatalogBook.BookFields(New String() {CLS_ProjectVariableInfo.DBFieldName.ProgramName, CLS_ProjectVariableInfo.DBFieldName.SectionName,
                                                                CLS_ProjectVariableInfo.DBFieldName.VariableName, CLS_ProjectVariableInfo.DBFieldName.VariableType,
                                                                CLS_ProjectVariableInfo.DBFieldName.ValueType, CLS_ProjectVariableInfo.DBFieldName.ClaveValue,
                                                                CLS_ProjectVariableInfo.DBFieldName.TextoValue, CLS_ProjectVariableInfo.DBFieldName.FileValue},
                                                  New String() {CLS_ProjectVariableInfo.DBFieldName.NumeroValue},
                                                  New String() {CLS_ProjectVariableInfo.DBFieldName.FechaValue})
        End Function
    End Class
End Namespace
