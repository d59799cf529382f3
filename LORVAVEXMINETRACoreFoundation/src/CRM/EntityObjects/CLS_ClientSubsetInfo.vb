' Holds a client subset record with a Nombre, a Descripcion and a Sentencia text. FieldName lists
' their column names, with num_doc as the Id column, and every string starts empty instead of
' Nothing.
Namespace CRM.EntityObjects

    Public Class CLS_ClientSubsetInfo

        Class FieldName

            Public Const Id As String = "num_doc"

            Public Const Nombre As String = "Nombre"

            Public Const Descripcion As String = "Descripcion"

            Public Const Sentencia As String = "Sentencia"

        End Class

        Public Property Id As Integer

        Public Property Nombre As String = String.Empty

        Public Property Descripcion As String = String.Empty

        Public Property Sentencia As String = String.Empty

        ''' <summary>
        ''' Returning Nombre makes a list or combo box bound to these objects show each subset by
        ''' its name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.Nombre
        End Function
    End Class

End Namespace
