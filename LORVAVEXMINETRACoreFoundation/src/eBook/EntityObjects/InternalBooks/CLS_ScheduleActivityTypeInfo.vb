Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Clase que almacena informacion de un tipo de actividad de agenda
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_ScheduleActivityTypeInfo
        ''' <summary>
        ''' Identificador del tipo de actividad
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Id As Integer
        ''' <summary>
        ''' Nombre del tipo de actividad
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Name As String = String.Empty

        ''' <summary>
        ''' In this class the mapping class is named FieldName, while the project variable class
        ''' uses DBFieldName.
        ''' </summary>
        Public Class FieldName
            ''' <summary>
            ''' The identifier is stored in "NUM_DOC".
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            ''' <summary>
            ''' The name is stored in "DescrTipo".
            ''' </summary>
            Public Const Name As String = "DescrTipo"
        End Class
    End Class
End Namespace
