' Stand-in for CrystalDecisions.Shared and CrystalDecisions.ReportSource as the CoreFoundation report classes and
' CLS_ReportBAL use them: logon information, parameter fields, the report cache contract. A plain stand-in.
Imports CrystalDecisions.CrystalReports.Engine

Namespace CrystalDecisions.Shared

    Public Enum OpenReportMethod
        OpenReportByTempCopy = 0
    End Enum

    Public Interface IParameterField
    End Interface

    ''' <summary>Named by the Cached* classes for their toolbox bitmap.</summary>
    Public Class ExportOptions
    End Class

    Public Class RequestContext
    End Class

    Public Class ConnectionInfo
        Public Property ServerName As String
        Public Property DatabaseName As String
        Public Property UserID As String
        Public Property Password As String
        Public Property IntegratedSecurity As Boolean
    End Class

    Public Class TableLogOnInfo
        Public Property ConnectionInfo As New ConnectionInfo()
    End Class

End Namespace

Namespace CrystalDecisions.ReportSource

    Public Interface ICachedReport
        Property IsCacheable As Boolean
        Property ShareDBLogonInfo As Boolean
        Property CacheTimeOut As TimeSpan
        Function CreateReport() As ReportDocument
        Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String
    End Interface

    Public NotInheritable Class CachedReportConstants
        ''' <summary>How long a cached report is kept; nothing caches reports here, so it is only the value the Cached* classes report.</summary>
        Public Shared ReadOnly DEFAULT_TIMEOUT As TimeSpan = TimeSpan.FromHours(1)

        Private Sub New()
        End Sub
    End Class

End Namespace
