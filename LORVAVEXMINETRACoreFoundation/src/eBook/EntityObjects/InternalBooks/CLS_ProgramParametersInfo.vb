' Describes one parameter of a procedure, with DataBaseFieldNames giving the column names and the
' properties holding its type, comparator, default value and mandatory and read-only flags.
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_ProgramParametersInfo
        Public Class DataBaseFieldNames
            Public Const Id As String = "NUM_DOC"
            Public Const Name As String = "Name"
            Public Const Description As String = "Description"
            Public Const FieldType As String = "FieldType"
            Public Const Comparator As String = "Comparator"
            Public Const DefaultValue As String = "DefaultValue"
            Public Const ProcedureId As String = "ProcedureId"
            Public Const Type As String = "Type"
            Public Const EnvironmentVariable As String = "EnvironmentVariable"
            Public Const IdHelp As String = "IdHelp"
            Public Const Mandatory As String = "Mandatory"
            ''' <summary>
            ''' ReadOnly is a reserved word in Visual Basic and would need brackets as a member
            ''' name; here the member is Read_Only and the constant's value stays "ReadOnly".
            ''' </summary>
            Public Const Read_Only As String = "ReadOnly"
        End Class
        Public Property Id As Integer

        Public Property ProcedureId As Integer
        Public Property Type As String
        Public Property Name As String
        Public Property Description As String
        Public Property FieldType As String
        Public Property Comparator As String
        Public Property DefaultValue As String
        ''' <summary>
        ''' EnvironmentVariable and IdHelp are Integers that default to 0, while the string
        ''' properties default to Nothing.
        ''' </summary>
        Public Property EnvironmentVariable As Integer
        Public Property IdHelp As Integer
        Public Property Mandatory As Boolean
        Public Property Read_Only As Boolean
    End Class
End Namespace
