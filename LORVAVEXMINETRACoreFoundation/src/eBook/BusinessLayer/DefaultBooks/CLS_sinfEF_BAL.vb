' Sets up the structures for one company from a stored book template, if a template named
' "sinfEF_financiera" exists. The template's id drives nine calls to GetBookStructure: three key
' kinds ("TemplateId", "TemplateName", "Template") for each of three years. Each structure is
' passed to VerifyBookStruct straight away. Any failure is written to the console and rethrown
' under the method label.
#Region " Imports "

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports System.Data.Odbc
Imports System.Data.OleDb

#End Region

Namespace eBook.BusinessLayer.DefaultBooks
    Public Class CLS_sinfEF_BAL
        Public Sub Create_sinfEF_BooksPHR(ByVal ClaveEmpresa As String)
            '   Creación y configuración de Libros sinfEF
            Dim __name As String = "InitializeSinFBalSheetBooks_sinf"
            Try
                Dim PhrBalBll As New CLS_BookDatosPHRbal
                Dim UserBookBll As New CLS_Book
                Dim BookStruct As New CLS_BookStructure
                Dim TemplateName As String = "sinfEF_financiera"
                ' A template that is not found gives Nothing, and the method then returns without
                ' doing anything.
                Dim BookInfo As CLS_BookInfo = New CLS_Book().GetBook(TemplateName)
                Dim BookExists As Boolean = BookInfo IsNot Nothing
                If BookExists Then
                    Dim TemplateId As Integer = BookInfo.TemplateId
                    ' The template id is passed as text along with the key kind, company key and
                    ' year. The current year comes first, then Now.Year + 1, then Now.Year - 1, so
                    ' if Now.Year is Y, the years are Y, Y+1 and Y-1.
                    BookStruct = PhrBalBll.GetBookStructure(__name, CStr(TemplateId), "TemplateId", ClaveEmpresa, CStr(Now.Year))
                    ' BookStruct is overwritten before each check, so each check sees only the
                    ' structure just fetched, always with True.
                    UserBookBll.VerifyBookStruct(BookStruct, True)
                    BookStruct = PhrBalBll.GetBookStructure(__name, CStr(TemplateId), "TemplateName", ClaveEmpresa, CStr(Now.Year))
                    UserBookBll.VerifyBookStruct(BookStruct, True)
                    BookStruct = PhrBalBll.GetBookStructure(__name, CStr(TemplateId), "Template", ClaveEmpresa, CStr(Now.Year))
                    UserBookBll.VerifyBookStruct(BookStruct, True)
                    BookStruct = PhrBalBll.GetBookStructure(__name, CStr(TemplateId), "TemplateId", ClaveEmpresa, CStr(Now.Year + 1))
                    UserBookBll.VerifyBookStruct(BookStruct, True)
                    BookStruct = PhrBalBll.GetBookStructure(__name, CStr(TemplateId), "TemplateName", ClaveEmpresa, CStr(Now.Year + 1))
                    UserBookBll.VerifyBookStruct(BookStruct, True)
                    BookStruct = PhrBalBll.GetBookStructure(__name, CStr(TemplateId), "Template", ClaveEmpresa, CStr(Now.Year + 1))
                    UserBookBll.VerifyBookStruct(BookStruct, True)
                    BookStruct = PhrBalBll.GetBookStructure(__name, CStr(TemplateId), "TemplateId", ClaveEmpresa, CStr(Now.Year - 1))
                    UserBookBll.VerifyBookStruct(BookStruct, True)
                    BookStruct = PhrBalBll.GetBookStructure(__name, CStr(TemplateId), "TemplateName", ClaveEmpresa, CStr(Now.Year - 1))
                    UserBookBll.VerifyBookStruct(BookStruct, True)
                    BookStruct = PhrBalBll.GetBookStructure(__name, CStr(TemplateId), "Template", ClaveEmpresa, CStr(Now.Year - 1))
                    UserBookBll.VerifyBookStruct(BookStruct, True)
                End If
            Catch ex As Exception
                ' Only the message text is kept, with the method label as a prefix.
                Dim msg As String = String.Format(__name & " : {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub
    End Class
End Namespace
