Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.Trace

Namespace eBook.BusinessLayer.DefaultBooks
Public Class CLS_PresupuestoBAL
    Inherits CLS_BaseDefaultBook

#Region " Properties "

    Public Overrides ReadOnly Property Book_Name() As String
        Get
            ' Returns the same text as the BookName constant below, so changing one means changing
            ' both.
            Return "ePresupuesto"
        End Get
    End Property

    Public Const BookName As String = "ePresupuesto"

#End Region

    ''' <summary>
    ''' Retorna la estructura del libro "Presupuesto"
    ''' </summary>
    ''' <param name="AssemblyName">Nombre del ensamblado desde donde se obtiene el libro</param>
    ''' <returns>Retorna la estructura de la información del libro mas la plantilla</returns>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim BookStructure As CLS_BookStructure = Nothing
        Try
            Dim objBookInfo As New EntityObjects.CLS_BookInfo
            With objBookInfo
                .Description = BookName
                .HeaderTableName = BookName
                .Name = BookName
            End With

            Dim objBAL_SAldo As New CLS_SaldoBAL

            Dim objTemplate As New CLS_Template
            With objTemplate
                .Description = "Saldo de Documentos"
                ' Template fields come from the shared member of CLS_SaldoBAL, not from an
                ' instance.
                .Fields = CLS_SaldoBAL.GetTemplateFieldCollection
            End With

            BookStructure = New CLS_BookStructure(AssemblyName, objBookInfo, BookName, objTemplate)
        Catch ex As System.Exception
            ' The original error is kept as InnerException. Since every failure is rethrown, the
            ' Return below runs only on success and never yields Nothing.
            Throw New System.Exception(String.Format("Error al obtener la estructura del libro. {0}", ex.Message), ex)
        End Try

        Return BookStructure
    End Function

    ''' <summary>
    ''' Retorna la estructura del libro "Presupuesto"
    ''' </summary>
    ''' <param name="AssemblyName">Nombre del ensamblado desde donde se obtiene el libro</param>
    ''' <param name="BookNames">Nombre de las universalidades que va a contener el libro</param>
    ''' <returns>Retorna la estructura de la información del libro mas la plantilla</returns>
    Public Function GetBookStructure(ByVal AssemblyName As String, ByVal BookNames As String) As CLS_BookStructure
        Dim BookStructure As CLS_BookStructure = Nothing
        Try
            Dim objBookInfo As New EntityObjects.CLS_BookInfo
            With objBookInfo
                .Description = BookName
                ' Only Description and Name are set here, and HeaderTableName stays unset, unlike
                ' the single-argument overload. In Replacements, BookName is argument {0} and
                ' BookNames is {1}.
                .Name = String.Format(Replacements, BookName, BookNames)
            End With

            Dim objBAL_SAldo As New CLS_SaldoBAL

            Dim objTemplate As New CLS_Template
            With objTemplate
                .Description = String.Format(Replacements, "Saldo de Documentos", BookNames)
                .Fields = CLS_SaldoBAL.GetTemplateFieldCollection
            End With

            ' This overload passes the template text, not BookName, as the third argument.
            BookStructure = New CLS_BookStructure(AssemblyName, objBookInfo, "Saldo de Documentos", objTemplate)
        Catch ex As System.Exception
            Throw New System.Exception(String.Format("Error al obtener la estructura del libro. {0}", ex.Message), ex)
        End Try

        Return BookStructure
    End Function

    Public Overrides Sub VerifyHelpinFields()
    End Sub

End Class
End Namespace
