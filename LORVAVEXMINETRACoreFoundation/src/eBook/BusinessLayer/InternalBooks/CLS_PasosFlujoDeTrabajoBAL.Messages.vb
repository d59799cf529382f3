Namespace eBook.BusinessLayer.InternalBooks
    Partial Public Class CLS_PasosFlujoDeTrabajoBAL
        ''' <summary>
        ''' The first two messages carry a {0} placeholder for String.Format, while the third is
        ''' used as written.
        ''' </summary>
        Private Const m_ANReadingException As String = "Error al leer los pasos del flujo de trabajo: {0}"
        Private Const m_ANUnknownException As String = "Error al guardar el paso del flujo de trabajo: {0}"
        Private Const m_EntityObjectNull As String = "No se indicó el paso del flujo de trabajo."

        ''' <summary>Name under which the documents waiting to be signed are shown.</summary>
        Private Function GetTextForResourceBookName() As String
            ' The name is read from the project resources and not written into the code.
            Return My.Resources.DoctosPorFirmar
        End Function
    End Class
End Namespace
