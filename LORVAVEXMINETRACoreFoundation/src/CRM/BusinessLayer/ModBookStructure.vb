Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace CRM.BusinessLayer
    ''' <summary>
    ''' Builds the book structures that the CRM and Front business classes hand to CLS_CRM: an active book
    ''' whose header fields are listed in order, one template version.
    ''' </summary>
    Friend Module ModBookStructure
        ''' <summary>
        ''' One version string serves as both the template's Version and the version handed to
        ''' CLS_BookStructure, so the two always match.
        ''' </summary>
        Friend Const TemplateVersion As String = "1.0.0.0"

        Friend Function NewField(ByVal FieldName As String, ByVal Description As String, ByVal FieldType As String, ByVal Length As Integer) As CLS_Template_Fields
            ' Every field built here is optional and editable, has an empty Letter and section
            ' type "E". TabIndex is left for NewBookStructure to assign.
            Return New CLS_Template_Fields With {.FieldName = FieldName, .Description = Description, .FieldType = FieldType, .Length = Length,
                                                  .isMandatory = False, .Letter = String.Empty, .Read_Only = False, .SectionType = "E"c}
        End Function

        Friend Function NewBookStructure(ByVal AssemblyName As String, ByVal BookName As String, ByVal Description As String, ByVal ParamArray Fields As CLS_Template_Fields()) As CLS_BookStructure
            Try
                ' A new book starts Active with both its initial and current folio at 1, and
                ' records the current global user's login as LastUser.
                Dim Book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login,
                                                   .Name = BookName, .Description = Description, .Status = CLS_BookInfo.eStatus.Active}
                Dim FieldList As New CLS_Template_Field_Collection
                For Index As Integer = 0 To Fields.Length - 1
                    ' TabIndex is written onto the caller's field objects in argument order, so
                    ' reordering the NewField calls reorders the fields. With no fields the list
                    ' stays empty.
                    Fields(Index).TabIndex = Index
                    FieldList.Add(Fields(Index))
                Next
                ' The template's Description is the book name, not the readable description given
                ' to the book.
                Dim Template As New CLS_Template With {.Description = BookName, .Fields = FieldList, .Version = TemplateVersion}
                Return New CLS_BookStructure(AssemblyName, Book, TemplateVersion, Template)
            Catch ex As Exception
                ' Any failure is rethrown as a plain Exception that names the book and carries the
                ' original message text.
                Dim Message As String = String.Format("No se pudo crear la estructura del libro {0}. Error: {1}", BookName, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function
    End Module
End Namespace
