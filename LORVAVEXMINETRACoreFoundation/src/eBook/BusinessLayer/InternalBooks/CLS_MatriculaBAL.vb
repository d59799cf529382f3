Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Folio series (iMatriculaConfig book): each series keeps the last folio given.
    ''' </summary>
    Public Class CLS_MatriculaBAL
        ''' <summary>
        ''' The data-layer object is created with each instance. Every method and the
        ''' ConnectionString property delegate to it, so this class keeps no state of its own.
        ''' </summary>
        Private m_DAL As New CLS_MatriculaDal

        Public Property ConnectionString As String
            Get
                Return m_DAL.ConnectionString
            End Get
            Set(ByVal value As String)
                m_DAL.ConnectionString = value
            End Set
        End Property

        Public Function GetMatriculas(ByVal Serie As String) As CLS_MatriculaInfo
            Return m_DAL.GetMatriculas(Serie)
        End Function

        Public Function Insert(ByVal MatriculaInfo As CLS_MatriculaInfo) As Integer
            Return m_DAL.Insert(MatriculaInfo)
        End Function

        ''' <summary>The folio the series gives next.</summary>
        Public Function GetFolio(ByVal Serie As String) As Integer
            ' This returns the data layer's next folio for the series without advancing it.
            ' UpdateFol is the call that moves the series forward.
            Return m_DAL.GetFolio(Serie)
        End Function

        ''' <summary>Advances the series' folio.</summary>
        Public Function UpdateFol(ByVal Serie As String) As Integer
            ' The series' folio is advanced, and the data layer's result is returned as given.
            Return m_DAL.UpdateFol(Serie)
        End Function
    End Class
End Namespace
