Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Report class of the embedded Crystal report sinfBalanzaDeComprobación15_50.rpt, created by CachedsinfBalanzaDeComprobación15_50.
''' </summary>
Public Class sinfBalanzaDeComprobación15_50
    Inherits ReportClass

    Public Overrides Property ResourceName() As String
        Get
            Return "sinfBalanzaDeComprobación15_50.rpt"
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
            Return "LORVAVEX.MINETRA.CoreFoundation.sinfBalanzaDeComprobación15_50.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property
End Class
