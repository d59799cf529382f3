' Stand-in for CrystalDecisions.CrystalReports.Engine as the CoreFoundation report classes (RPT_Sinf_*, sinf*, Cached*)
' and CLS_ReportBAL.LoadRPT use it. A plain stand-in: no .rpt layout can be read here, so a report has no
' sections, parameter fields, tables or subreports; it keeps the file it was loaded from, the logon
' information and the parameter values it is given.
Imports System.ComponentModel
Imports System.IO
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Inherits Component

        Private mFileName As String
        Private ReadOnly mParameterValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public ReadOnly Property ReportDefinition As New ReportDefinition()
        Public ReadOnly Property DataDefinition As New DataDefinition()
        Public ReadOnly Property Database As New Database()
        Public ReadOnly Property Subreports As IList(Of ReportDocument) = New List(Of ReportDocument)()

        ''' <summary>Loads a report file; a file that does not exist throws FileNotFoundException.</summary>
        Public Sub Load(ByVal filename As String, ByVal openMethod As OpenReportMethod)
            If Not File.Exists(filename) Then Throw New FileNotFoundException("Report file not found.", filename)
            mFileName = filename
        End Sub

        Public Sub SetParameterValue(ByVal name As String, ByVal val As Object)
            mParameterValues(name) = val
        End Sub

        ''' <summary>Closes the loaded report: it no longer names a file.</summary>
        Public Sub Close()
            mFileName = Nothing
        End Sub
    End Class

    ''' <summary>A report compiled into the program; its layout is the embedded resource it names.</summary>
    Public Class ReportClass
        Inherits ReportDocument

        Public Overridable Property ResourceName As String
        Public Overridable Property NewGenerator As Boolean
        Public Overridable Property FullResourceName As String
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property Sections As IList(Of Section) = New List(Of Section)()
    End Class

    Public Class DataDefinition
        Public ReadOnly Property ParameterFields As IList(Of IParameterField) = New List(Of IParameterField)()
    End Class

    Public Class Section
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables()
    End Class

    Public Class Tables
        Inherits List(Of Table)
    End Class

    Public Class Table
        Public Property Location As String = String.Empty
        Public Property LogOnInfo As New TableLogOnInfo()

        Public Sub ApplyLogOnInfo(ByVal logOnInfo As TableLogOnInfo)
            Me.LogOnInfo = logOnInfo
        End Sub
    End Class

End Namespace
