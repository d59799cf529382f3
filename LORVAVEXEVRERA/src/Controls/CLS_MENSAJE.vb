' Stores alert and flag messages as database rows and reads them back. One object carries a
' message's fields. Save inserts them as a new BITACORAS_ALERTAS row, Update rewrites its
' destination, time and text columns by Id, UpdateStatus changes only Status, and Delete removes
' the row. Shared functions return a user's alerts or flags as tables, or one active flag as an
' object. Each statement is built as SQL text with quoted values passed through SqlText, and each
' method catches its own errors, shows them in a message box and then returns normally or with
' Nothing.
Namespace Controls
Public Class CLS_MENSAJE
    Public Property Id As Integer
    ''' <summary>
    ''' New messages default to the type Activa; GetBanderasById_ overwrites it with Bandera.
    ''' </summary>
    Public Property TipoMsg As String = "Activa"
    Public Property TipoUsr As String = String.Empty
    Public Property Accion As Integer
    Public Property Status As String = String.Empty
    Public Property Destino As Integer
    Public Property ClaveDestino As String = String.Empty
    Public Property Origen As Integer
    Public Property NombreOrigen As String = String.Empty
    Public Property Control As String = String.Empty
    Public Property Linea1 As String = String.Empty
    Public Property Linea2 As String = String.Empty
    Public Property Linea3 As String = String.Empty
    Public Property Linea4 As String = String.Empty
    Public Property Linea5 As String = String.Empty
    Public Property Confirmacion As Boolean = False
    Public Property Sender As String = String.Empty
    Public Property Fecha As DateTime = Now
    ''' <summary>
    ''' Save and Update write FechaInicio and FechaFin, so any left unset are stored as the moment
    ''' the object was created.
    ''' </summary>
    Public Property FechaInicio As DateTime = Now
    Public Property FechaFin As DateTime = Now
    Public Property Hora As String = String.Empty

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil; Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("'", "''")
    End Function

    Sub Save()
        Try
            ' The server stamps Fecha with GETDATE(), so the Fecha property is not stored.
            ' NombreOrigen fills NombreDestino. CInt(True) is -1, so Confirmacion is sent as -1 or
            ' 0. hh:mm tt writes 12-hour time with the invariant AM/PM mark, e.g. 14:05 becomes
            ' 02:05 PM.
            Dim cn As String = "INSERT INTO BITACORAS_ALERTAS (TipoMsg,Status,Destino_destino,NombreDestino,Fecha,Hora,Origen,Confirmacion,Linea1,Linea2,Linea3,FechaInicio,FechaFin) 
                    VALUES('" & SqlText(TipoMsg) & "','" & SqlText(Status) & "'," & Destino.ToString & ",'" & SqlText(NombreOrigen) & "',GETDATE(),'" & SqlText(Hora) & "'," & Origen.ToString & "," & CInt(Confirmacion).ToString & ",'" & SqlText(Linea1) & "','" & SqlText(Linea2) & "','" & SqlText(Linea3) & "','" & FechaInicio.ToString("yyyy-MM-dd hh:mm tt", System.Globalization.CultureInfo.InvariantCulture) & "','" & FechaFin.ToString("yyyy-MM-dd hh:mm tt", System.Globalization.CultureInfo.InvariantCulture) & "')"

            DataAccess.SqlHelper.ExecuteNonQuery(cn, [GLOBAL].CONFIG.CONN_STRING_PASS)

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub
    Sub Delete()
        Try
            ' Removes the row whose IdMsg equals Id; with Id left at its default 0, it targets
            ' IdMsg 0.
            Dim cn As String = $"DELETE FROM BITACORAS_ALERTAS WHERE IdMsg ={Id}"
            DataAccess.SqlHelper.ExecuteNonQuery(cn, [GLOBAL].CONFIG.CONN_STRING_PASS)
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub
    Sub Update()
        Try

            ' TipoMsg, Status, Origen and Confirmacion keep their stored values here; Status
            ' changes go through UpdateStatus.
            Dim cn As String = "UPDATE BITACORAS_ALERTAS SET Destino_destino = " & Destino.ToString & ", NombreDestino = '" & SqlText(NombreOrigen) & "', Hora = '" & SqlText(Hora) & "', FechaInicio = '" & FechaInicio.ToString("yyyy-MM-dd hh:mm tt", System.Globalization.CultureInfo.InvariantCulture) & "', FechaFin = '" & FechaFin.ToString("yyyy-MM-dd hh:mm tt", System.Globalization.CultureInfo.InvariantCulture) & "', Linea1 = '" & SqlText(Linea1) & "', Linea2 = '" & SqlText(Linea2) & "', Linea3 = '" & SqlText(Linea3) & "' WHERE IdMsg = " & Id.ToString & ""

            cn = DataAccess.SqlHelper.ExecuteNonQuery(cn, [GLOBAL].CONFIG.CONN_STRING_PASS)
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

    Sub UpdateStatus()
        Try
            Dim cn As String = "UPDATE BITACORAS_ALERTAS SET Status = '" & SqlText(Status) & "' WHERE IdMsg = " & Id.ToString & ""
            cn = DataAccess.SqlHelper.ExecuteNonQuery(cn, [GLOBAL].CONFIG.CONN_STRING_PASS)
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try


    End Sub
    Public Shared Function GetAllMessageByUser_(ByVal IdUser As Integer) As DataTable
        Dim _DtResult As DataTable = Nothing
        Try
            ' Returns all alerts addressed to the user, newest Fecha first, or Nothing if the
            ' query fails.
            Dim cn As String = "SELECT Distinct  * FROM BITACORAS_ALERTAS WHERE Destino_destino = " & IdUser.ToString & " ORDER BY Fecha DESC"

            Return DataAccess.SqlHelper.ExecuteDatatable(cn, [GLOBAL].CONFIG.CONN_STRING_PASS)

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
        Return _DtResult
    End Function
    Public Shared Function GetBanderasById_(ByVal IdBandera As Integer) As CLS_MENSAJE
        Dim _Dt As DataTable
        Dim _Cls As CLS_MENSAJE = Nothing

        Try
            ' Only active flags qualify whose FechaFin is null or later than today's UTC date at
            ' midnight, so a flag ending later today still counts; the newest by Fecha comes
            ' first.
            Dim cn As String = "SELECT * FROM BITACORAS_BANDERAS B WHERE B.Status = 'Activa' AND  B.IdBandera =" & IdBandera.ToString & " AND   (B.FechaFin > CONVERT(date, GETUTCDATE()) OR B.FechaFin is null) order by Fecha desc"

            _Dt = DataAccess.SqlHelper.ExecuteDatatable(cn, [GLOBAL].CONFIG.CONN_STRING_PASS)


            ' A null table and an empty result both end with Nothing.
            If _Dt IsNot Nothing Then
                If _Dt.Rows.Count > 0 Then
                    _Cls = New CLS_MENSAJE
                    ' Only the first, newest row is read. IdOrigen becomes Destino and NombreRef
                    ' becomes NombreOrigen, Id comes from the argument, and Origen, Confirmacion
                    ' and FechaFin keep their defaults.
                    With _Dt.Rows(0)
                        _Cls.Id = IdBandera
                        _Cls.Destino = .Item("IdOrigen")
                        _Cls.ClaveDestino = .Item("ClaveControl")
                        _Cls.NombreOrigen = .Item("NombreRef")
                        _Cls.Sender = .Item("Generador")
                        _Cls.TipoMsg = "Bandera"
                        _Cls.Status = "Activa"
                        _Cls.Linea1 = .Item("Linea1")
                        _Cls.Linea2 = .Item("Linea2")
                        _Cls.Linea3 = .Item("Linea3")

                        _Cls.FechaInicio = .Item("FechaInicio")
                        _Cls.Hora = .Item("Hora")
                    End With
                    Return _Cls
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
        Return _Cls
    End Function
    Public Shared Function GetAllBanderasByUser_(ByVal IdUser As Integer) As DataTable
        Dim _DtResult As DataTable = Nothing
        Try
            ' Works like GetAllMessageByUser_, but over BITACORAS_BANDERAS.
            Dim cn As String = "SELECT Distinct  * FROM BITACORAS_BANDERAS WHERE Destino_destino = " & IdUser.ToString & " ORDER BY Fecha DESC"

            Return DataAccess.SqlHelper.ExecuteDatatable(cn, [GLOBAL].CONFIG.CONN_STRING_PASS)

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
        Return _DtResult
    End Function
End Class
End Namespace
