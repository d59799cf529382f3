Namespace eBook
    ''' <summary>
    ''' Información de los libros de un reporte: guarda los libros que el usuario reemplazó en las
    ''' preguntas del reporte (CTRL_PNLBOOKPROMPTS).
    ''' </summary>
    Public Class CTRL_REPORTBOOKSINFO
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' Libros modificados (copia de la tabla de libros del panel de preguntas).
        ''' </summary>
        Public Property MODBOOKS As DataTable
    End Class
End Namespace
