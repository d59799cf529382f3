Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Clase que almacena información de una variable de proyecto (Clave ValorNumerico, Cadena, Fecha y Archivo)
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_ProjectVariableInfo
        ''' <summary>
        ''' Identificador de la variable de proyecto
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Id As Integer
        ''' <summary>
        ''' Nombre del programa
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ProgramName As String = String.Empty
        ''' <summary>
        ''' Nombre de la seccion
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SectionName As String = String.Empty
        ''' <summary>
        ''' Nombre de la variable
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property VariableName As String = String.Empty
        ''' <summary>
        ''' Tipo de Variable
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property VariableType As String = String.Empty
        ''' <summary>
        ''' Tipo de Valor
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ValueType As String = String.Empty
        ''' <summary>
        ''' Valor de Clave
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ClaveValue As String = String.Empty
        ''' <summary>
        ''' Valor de Cadena
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property TextoValue As String = String.Empty
        ''' <summary>
        ''' Valor de ValorNumerico
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property NumeroValue As Double
        ''' <summary>
        ''' Valor de Fecha
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public m_FechaValue As Date
        ''' <summary>
        ''' The public field m_FechaValue and this property share the same storage, so writing
        ''' either one changes the other. When nothing is assigned, the value is Date.MinValue (1
        ''' January 0001), not Nothing.
        ''' </summary>
        Public Property FechaValue() As Date
            Get
                Return m_FechaValue
            End Get
            Set(ByVal Value As Date)
                m_FechaValue = Value
            End Set
        End Property
        ''' <summary>
        ''' Ruta del archivo
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public m_FileValue As String
        ''' <summary>
        ''' Unlike the other string members, which start as String.Empty, FileValue starts as
        ''' Nothing. Callers must handle Nothing before using it as a path.
        ''' </summary>
        Public Property FileValue() As String
            Get
                Return m_FileValue
            End Get
            Set(ByVal Value As String)
                m_FileValue = Value
            End Set
        End Property
        ''' <summary>
        ''' Nombres de los campos correspondientes a variables de proyecto
        ''' </summary>
        ''' <remarks></remarks>
        Public Class DBFieldName
            ''' <summary>
            ''' The identifier maps to the column "Num_doc", not to a column named after the
            ''' property.
            ''' </summary>
            Public Const Id As String = "Num_doc"
            Public Const ProgramName As String = "ProgramName"
            Public Const SectionName As String = "SectionName"
            Public Const VariableName As String = "VariableName"
            Public Const VariableType As String = "VariableType"
            Public Const ValueType As String = "ValueType"
            Public Const ClaveValue As String = "ClaveValue"
            Public Const TextoValue As String = "TextoValue"
            ''' <summary>
            ''' Reading this column gives 0 for a new instance, because a Double with no initializer
            ''' defaults to zero.
            ''' </summary>
            Public Const NumeroValue As String = "NumeroValue"
            Public Const FechaValue As String = "FechaValue"
            Public Const FileValue As String = "FileValue"
        End Class
    End Class
End Namespace
