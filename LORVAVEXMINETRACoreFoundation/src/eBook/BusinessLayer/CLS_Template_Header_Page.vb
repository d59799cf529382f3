Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Páginas (pestañas) del encabezado de una plantilla, libro TemplatePages_Sist.
    ''' </summary>
    Public Class CLS_Template_Header_Page
        Public Shared Function FindBy(ByVal Page As CLS_TemplateHeaderPageInfo) As List(Of CLS_TemplateHeaderPageInfo)
            Return DataLayer.InternalBooks.CLS_Template_HDR_Page.FindBy(Page)
        End Function

        ''' <summary>
        ''' Inserta la página si no tiene Id, si no la actualiza.
        ''' </summary>
        ''' <returns>Id de la página insertada o número de registros actualizados.</returns>
        Public Shared Function Save(ByVal Page As CLS_TemplateHeaderPageInfo) As Integer
            If Page Is Nothing Then Throw New Exception("No Row")
            If Page.Id = 0 Then
                Page.Id = DataLayer.InternalBooks.CLS_Template_HDR_Page.Insert(Page)
                Return Page.Id
            Else
                Return DataLayer.InternalBooks.CLS_Template_HDR_Page.Update(Page)
            End If
        End Function
    End Class
End Namespace
