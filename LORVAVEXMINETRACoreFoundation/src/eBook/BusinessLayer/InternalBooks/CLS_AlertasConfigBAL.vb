Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Alerts (eAviso book): a title and the value the alert watches.
    ''' </summary>
    Public Class CLS_AlertasConfigBAL
        Private m_DAL As New CLS_AlertasConfigDAL

        ''' <summary>
        ''' Stores the current month as the value of the alert with this title, creating the alert
        ''' (active) when there is none; the instructions name the program and section it belongs to.
        ''' </summary>
        Public Sub UpdateProcessMonth(ByVal Titulo As String, ByVal ProgramName As String, ByVal Code As String)
            Dim Info As CLS_AlertasConfigInfo = Nothing
            If m_DAL.GetId(Titulo) > 0 Then Info = m_DAL.GetEntityObject(Titulo)
            If Info Is Nothing Then Info = New CLS_AlertasConfigInfo With {.Titulo = Titulo, .Activo = 1}
            Info.Valor = Now.Month.ToString
            Info.Instrucciones = String.Format("{0} {1}", ProgramName, Code)
            If Info.Id = 0 Then
                m_DAL.Insert(Info)
            Else
                m_DAL.Update(Info)
            End If
        End Sub
    End Class
End Namespace
