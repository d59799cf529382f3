Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Base de los ensamblados (módulos) que instalan sus libros por defecto.
    ''' </summary>
    Public MustInherit Class CLS_AssemblyStructure
        Public MustOverride Function GetAssemblyDescription() As String
        Public MustOverride Function GetAssemblyName() As String
        Public MustOverride Function GetAssemblyIcon() As System.Drawing.Image
        Public MustOverride Function GetAssemblyUrl() As String
        Public MustOverride Function GetDefaultBookStruct() As List(Of CLS_BookStructure)

        ''' <summary>
        ''' Verifica (y crea si no existen) los libros por defecto del ensamblado.
        ''' </summary>
        ''' <returns>Número de libros creados.</returns>
        Public Overridable Function ExecuteAssemblyBookStructure() As Integer
            Dim Created As Integer = 0
            Dim BookList As List(Of CLS_BookStructure) = GetDefaultBookStruct()
            If BookList IsNot Nothing Then
                Dim BookLogic As New CLS_Book()
                For Each BookStruct As CLS_BookStructure In BookList
                    If BookStruct IsNot Nothing Then
                        ' A book that fails is written to the console and left behind, as the internal-book
                        ' installation does; the remaining books are still verified.
                        Try
                            Dim BookCreated As Boolean
                            BookLogic.VerifyBookStruct(BookStruct, BookCreated)
                            If BookCreated Then Created += 1
                        Catch ex As Exception
                            Console.WriteLine(String.Format("BookInstallation: {0}", ex.Message))
                        End Try
                    End If
                Next
            End If
            Return Created
        End Function
    End Class
End Namespace
