Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Report class of the embedded Crystal report RPT_Sinf_EstadodeResultadosXdepto04.rpt, created by CachedRPT_Sinf_EstadodeResultadosXdepto04.
''' </summary>
Public Class RPT_Sinf_EstadodeResultadosXdepto04
    Inherits ReportClass

    Public Overrides Property ResourceName() As String
        Get
            Return "RPT_Sinf_EstadodeResultadosXdepto04.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

    Public Overrides Property NewGenerator() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Do nothing
        End Set
    End Property

    Public Overrides Property FullResourceName() As String
        Get
            Return "LORVAVEX.MINETRA.CoreFoundation.RPT_Sinf_EstadodeResultadosXdepto04.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property
End Class
