' Lets the Crystal Reports cache create RPT_Sinf_BalanceGeneral06_3 documents on demand. Caching
' is on, database logon info is not shared between copies, and the timeout comes from
' CachedReportConstants. None of these settings can be changed through the setters.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Drawing.SystemIcons

<System.Drawing.ToolboxBitmap(GetType(ExportOptions), "report.bmp")>
Public Class CachedRPT_Sinf_BalanceGeneral06_3
    Inherits Component
    Implements ICachedReport
    Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            ' Each setter throws NotSupportedException, so changing the policy means editing the
            ' getters.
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
        ' Every call yields a separate report instance.
        Dim _rpt As New RPT_Sinf_BalanceGeneral06_3

        ' Sharing the component's Site places the report in the same container.
        _rpt.Site = Me.Site

        CreateReport = _rpt
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        ' Nothing is returned, so no customized cache key is added.
        Return Nothing
    End Function
End Class
