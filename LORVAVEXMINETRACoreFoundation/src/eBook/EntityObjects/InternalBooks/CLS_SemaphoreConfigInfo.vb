' Holds one configuration record: identity fields, integer references to a workspace, a schedule,
' one filter and one report per colour (green, yellow, red), a principal report, and a description
' text per colour. FieldName supplies a string key per property; most keys equal the property
' name, but the first four do not. All members are plain auto-properties with no checks.
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_SemaphoreConfigInfo
        Public Class FieldName
            ''' <summary>
            ''' These four constants have no As clause, unlike the keys below, and their texts
            ''' differ from the property names, with Id keyed as "NUM_DOC".
            ''' </summary>
            Public Const Id = "NUM_DOC"
            Public Const Code = "Codigo"
            Public Const Name = "Nombre"
            Public Const Description = "Descripcion"

            Public Const WorkspaceId As String = "WorkspaceId"

            Public Const ScheduleId As String = "ScheduleId"

            Public Const GreenFilterId As String = "GreenFilterId"

            Public Const YellowFilterId As String = "YellowFilterId"

            Public Const RedFilterId As String = "RedFilterId"

            Public Const ReportGreenId As String = "ReportGreenId"

            Public Const ReportYellowId As String = "ReportYellowId"

            Public Const ReportRedId As String = "ReportRedId"

            Public Const PrincipalReportId As String = "PrincipalReportId"

            Public Const DescriptionGreen As String = "DescriptionGreen"

            Public Const DescriptionYellow As String = "DescriptionYellow"

            Public Const DescriptionRed As String = "DescriptionRed"

            Public Const UsarAgenda As String = "UsarAgenda"

        End Class

        ''' <summary>
        ''' Reference fields are Integers defaulting to 0, and nothing here checks that a referenced
        ''' record exists.
        ''' </summary>
        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
        Public Property Description As String
        Public Property WorkspaceId As Integer
        Public Property ScheduleId As Integer
        Public Property GreenFilterId As Integer
        Public Property YellowFilterId As Integer
        Public Property RedFilterId As Integer

        Public Property ReportGreenId As Integer

        Public Property ReportYellowId As Integer
        Public Property ReportRedId As Integer
        Public Property PrincipalReportId As Integer
        ''' <summary>
        ''' The empty parentheses declare no parameters, so these are ordinary String properties
        ''' like the others.
        ''' </summary>
        Public Property DescriptionGreen() As String
        Public Property DescriptionYellow() As String
        Public Property DescriptionRed() As String

        ''' <summary>
        ''' Boolean flag stored beside ScheduleId; the class does not tie the two together.
        ''' </summary>
        Public Property UsarAgenda As Boolean

    End Class
End Namespace
