' Holds a book's identification code, book info, template and documentation text, with checks in
' the setters. The code and the book info reject unusable values by throwing, while the template
' and documentation accept anything, including Nothing. The four-argument constructor assigns
' through the properties, so the same checks apply to its arguments.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Namespace eBook.BusinessLayer
Public Class CLS_BookStructure
#Region " Public Props for inherited classes "
    Private _identificationCode As String = String.Empty
    Private _bookInfo As CLS_BookInfo
    Private _template As CLS_Template
    Private _bookDocumentation As String = String.Empty
#End Region
    Public Property IdentificationCode() As String
        Get
            Return _identificationCode
        End Get
        Set(ByVal value As String)
            ' Because of Trim, a code made only of spaces is rejected too. Rejection raises
            ' NullReferenceException even when the value is not Nothing.
            If value Is Nothing OrElse value.Trim = String.Empty Then
                Throw New NullReferenceException(wrnProhibitedNull)
            Else
                _identificationCode = value
            End If
        End Set
    End Property
    Public Property Book() As CLS_BookInfo
        Get
            Return _bookInfo
        End Get
        Set(ByVal Value As CLS_BookInfo)
            ' Only Nothing or an empty Name is rejected; a Name made of spaces passes because
            ' IsNullOrEmpty does not trim.
            If (Value Is Nothing OrElse String.IsNullOrEmpty(Value.Name)) Then
                Throw New Exception(wrnBookNameCannotBeNullOrEmpty)
            Else
                _bookInfo = Value
            End If
        End Set
    End Property
    Public Property Template() As CLS_Template
        Get
            Return _template
        End Get
        Set(ByVal value As CLS_Template)
            _template = value
        End Set
    End Property
    Public Property BookDocumentation As String
        Get
            Return _bookDocumentation
        End Get
        Set(value As String)
            _bookDocumentation = value
        End Set
    End Property
    ''' <summary>
    ''' Leaves Book and Template as Nothing and both strings empty, without running any setter
    ''' check.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByVal Identification_Code As String, ByVal BookCfg As CLS_BookInfo, ByVal Documentation As String, ByVal TemplateCfg As CLS_Template)
        ' IdentificationCode is set first, so an invalid code throws before BookCfg is checked.
        Me.IdentificationCode = Identification_Code
        Me.Book = BookCfg
        Me.BookDocumentation = Documentation
        Me.Template = TemplateCfg
    End Sub
End Class
End Namespace
