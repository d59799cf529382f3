' Serves the RPT_Sinf_AuxiliarDeCuentasMesDepto0670 report to the Crystal Reports caching layer.
' Caching is switched on, database logon info is kept per copy, and the timeout is the library
' default. CreateReport hands out a new report instance sited with this component.
Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Drawing.SystemIcons

<System.Drawing.ToolboxBitmap(GetType(ExportOptions), "report.bmp")>
Public Class CachedRPT_Sinf_AuxiliarDeCuentasMesDepto0670
    Inherits Component
    Implements ICachedReport
    Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            ' Each setter in this class throws NotSupportedException, so the cache policy is fixed
            ' by the getters and any assignment at run time fails.
            Throw (New NotSupportedException)
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            Throw (New NotSupportedException)
        End Set
    End Property

    Public Overridable Property CacheTimeOut() As TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal Value As TimeSpan)
            Throw (New NotSupportedException)
        End Set
    End Property

    Public Overridable Function CreateReport() As ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim _rpt As New RPT_Sinf_AuxiliarDeCuentasMesDepto0670

        ' Passing on this component's Site puts the new report in the same designer container.
        _rpt.Site = Me.Site

        CreateReport = _rpt
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        ' Nothing means no custom cache key is supplied.
        Return Nothing
    End Function
End Class
