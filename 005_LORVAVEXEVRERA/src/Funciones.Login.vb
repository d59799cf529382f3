Partial Public NotInheritable Class Funciones

    ''' <summary>
    ''' Pide datos de inicio 
    ''' </summary>
    ''' <param name="xUsr">Objeto usuario vacio</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' xUsr debe ser nulo
    ''' </remarks>
    Public Shared Function login_(ByVal xUsr As Classes.CLS_USUARIO) As Boolean
        Dim frm As New Forms.xLogin(xUsr)
        Try
            frm.ShowDialog()
            If frm.bSalir = True Then
                login_ = False
            Else
                xUsr = Nothing
                login_ = True
            End If

        Catch ex As Exception
            MessageBox.Show("Error al abrir Login. " & vbCrLf & ex.Message)
        Finally
            frm.Dispose()
        End Try
    End Function

End Class
