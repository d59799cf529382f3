' Maps rows of a satellite table to CLS_SatelliteInfo objects and writes satellite registrations
' through SqlHelper, using SQL text templates from SQL and column names from LITERALS. On the read
' path a query runs and each DataRow goes to GetSatellite(Row), which decrypts the serial key and
' expiration date stored in the row. On the write path one multi-statement command is built from
' SQL fragments and run in a single ExecuteNonQuery. Text values in that command pass through
' Funciones.sqlEscape, and keys and dates pass through CLS_Encryption.Encrypt. Every method except
' GetSatellites() uses the instance ConnectionString set in the constructor.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Namespace CHK_NET.DataLayer
Public Class CLS_SatelliteDAL
    ''' <summary>
    ''' Conexión a Base de datos
    ''' </summary>
    Public Property ConnectionString As String
    ''' <summary>
    ''' The connection string is copied only when the global config exists and holds a non-empty
    ''' value. Otherwise ConnectionString stays Nothing and must be assigned before any member other
    ''' than GetSatellites() is used.
    ''' </summary>
    Sub New()
        If [GLOBAL].CONFIG IsNot Nothing Then
            If String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) = False Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End If
    End Sub


    ''' <summary>
    ''' Obtiene un objeto que representa el Dataset de un satélite
    ''' </summary>
    Public Function GetSatellite(ByVal Row As DataRow) As CLS_SatelliteInfo
        ' A Nothing row gives Nothing back. Columns that hold DBNull leave the matching property
        ' at the value CLS_SatelliteInfo starts with.
        Dim obj As CLS_SatelliteInfo = Nothing
        If Row IsNot Nothing Then
            obj = New CLS_SatelliteInfo()
            With obj
                .ProgramCode = Row(LITERALS.ProgramCode).ToString().Trim()
                ' The serial key is stored encrypted and is decrypted here, so the object holds
                ' the key in the form that RegisterSatelliteSerialKey received before encrypting
                ' it.
                .SerialKey = CLS_Encryption.Decrypt(Row(LITERALS.SerialKey).ToString().Trim())
                If IsDBNull(Row(LITERALS.CreationDate)) = False Then
                    .CreationDate = CDate(Row(LITERALS.CreationDate))
                End If
                If IsDBNull(Row(LITERALS.IsActive)) = False Then
                    .IsActive = CBool(Row(LITERALS.IsActive))
                End If
                ' The expiration date is also stored as encrypted text, in the SQL.DateFormat
                ' layout the Register methods write. It is used only if the decrypted text parses
                ' as a date.
                Dim ExpirationDate As String = CLS_Encryption.Decrypt(Row(LITERALS.ExpirationDate).ToString().Trim())
                If String.IsNullOrEmpty(ExpirationDate) = False AndAlso IsDate(ExpirationDate) Then
                    .ExpirationDate = CDate(ExpirationDate)
                Else
                    ' When the decrypted text is empty or not a date, the expiration falls back to
                    ' one month after CreationDate. AddMonths clamps the day, so a creation on the
                    ' 31st of a month followed by a 30-day month expires on the 30th.
                    .ExpirationDate = .CreationDate.AddMonths(1)
                End If

                ' The Version column is optional. Rows from a query without it leave Version unset
                ' instead of failing on the missing column.
                If Row.Table.Columns.Contains(LITERALS.Version) AndAlso IsDBNull(Row(LITERALS.Version)) = False Then
                    .Version = Row(LITERALS.Version).ToString()
                End If
            End With
        End If
        Return obj
    End Function
    ''' <summary>
    ''' Obtiene un objeto que representa el Dataset del satélite filtrado por Código del Programa
    ''' </summary>
    Public Function GetSatellite(ByVal ProgramCode As String) As CLS_SatelliteInfo
        Dim obj As CLS_SatelliteInfo = Nothing
        ' The code is escaped before it is formatted into the SqlSatellite template. Only the
        ' first returned row is mapped, so extra rows for the same code are ignored, and an empty
        ' result gives Nothing.
        Dim strCommand As String = String.Format(SQL.SqlSatellite, Funciones.sqlEscape(ProgramCode))
        Dim dtSatellite As DataTable = SqlHelper.ExecuteDatatable(strCommand, ConnectionString)
        If dtSatellite IsNot Nothing AndAlso dtSatellite.Rows.Count > 0 Then
            obj = GetSatellite(dtSatellite.Rows(0))
        End If
        Return obj
    End Function
    ''' <summary>
    ''' Obtiene un listado de satélites
    ''' </summary>
    Public Function GetSatellites() As List(Of CLS_SatelliteInfo)
        ' This overload reads the connection string from the global config on each call, not from
        ' the ConnectionString property, so it does not depend on what the constructor stored.
        Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQL.SqlSatellites, [GLOBAL].CONFIG.SystemConnectionString)
        Dim lista As New List(Of CLS_SatelliteInfo)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            ' An empty or missing result gives an empty list, never Nothing.
            For Each dr As DataRow In dt.Rows
                lista.Add(GetSatellite(dr))
            Next
        End If
        Return lista
    End Function
    ''' <summary>
    ''' Obtiene un listado de satélites
    ''' </summary>
    Public Function GetSatellites(ConnectionString As String) As List(Of CLS_SatelliteInfo)
        ' This is the same mapping as GetSatellites(), run against a caller-supplied database; the
        ' parameter shadows the ConnectionString property.
        Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQL.SqlSatellites, ConnectionString)
        Dim lista As New List(Of CLS_SatelliteInfo)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                lista.Add(GetSatellite(dr))
            Next
        End If
        Return lista
    End Function
    ''' <summary>
    ''' Registra un satélite
    ''' </summary>
    Public Function RegisterSatellite(ProgramCode As String, Version As String) As Boolean
        ' Only ProgramCode is checked here; Version may be empty and is escaped as given.
        If String.IsNullOrEmpty(ProgramCode) Then
            Throw New Exception(XLS.Translation_Required_ProgramCode)
        End If
        Dim Command As New Text.StringBuilder
        ' The fragments are appended one per line in this order and sent as a single command: the
        ' count query and Satellite_Permanente, then the insert between
        ' SqlCodeSystemBeginWithoutSerialKey and SqlCodeSystemEnd, then the version update after
        ' SqlCodeSystemBegin2. Reordering these lines changes the text the database receives as
        ' one batch.
        Command.AppendLine(String.Format(SQL.SqlSatelliteCount, Funciones.sqlEscape(ProgramCode)))
        Command.AppendLine(SQL.Satellite_Permanente)
        Command.AppendLine(SQL.SqlCodeSystemBeginWithoutSerialKey)
        ' A registration without a serial key gets an expiration one month from now, formatted
        ' with SQL.DateFormat and encrypted. This is the same text GetSatellite later decrypts and
        ' parses.
        Command.AppendLine(String.Format(SQL.InsertSatelliteRegistrationWithoutSerialKey, Funciones.sqlEscape(ProgramCode), CLS_Encryption.Encrypt(Format(Now.AddMonths(1), SQL.DateFormat)), Funciones.sqlEscape(Version)))
        Command.AppendLine(SQL.SqlCodeSystemEnd)
        Command.AppendLine(SQL.SqlCodeSystemBegin2)
        Command.AppendLine(String.Format(SQL.UpdateSatelliteVersion, Funciones.sqlEscape(ProgramCode), Funciones.sqlEscape(Version)))
        ' The method returns True once ExecuteNonQuery returns and has no path that returns False.
        SqlHelper.ExecuteNonQuery(Command.ToString(), ConnectionString)
        Return True
    End Function
    ''' <summary>
    ''' Registra un satélite
    ''' </summary>
    Public Function RegisterSatelliteSerialKey(ProgramCode As String, SerialKey As String) As Boolean
        If String.IsNullOrEmpty(ProgramCode) Then
            Throw New Exception(XLS.Translation_Required_ProgramCode)
        End If
        If String.IsNullOrEmpty(SerialKey) Then
            Throw New Exception(XLS.Translation_Required_SerialKey)
        End If
        ' This fixed far-future date serves as the expiration for key registrations made without
        ' an explicit date.
        Dim Fecha As Date = New Date(2999, 12, 12)
        Dim Command As New Text.StringBuilder
        Command.AppendLine(String.Format(SQL.SqlSatelliteCount, Funciones.sqlEscape(ProgramCode)))
        Command.AppendLine(SQL.Satellite_Permanente)
        Command.AppendLine(SQL.SqlCodeSystemBegin)
        ' The insert and the later update after SqlCodeSystemBegin2 receive the same key and date,
        ' each encrypted with CLS_Encryption.Encrypt.
        Command.AppendLine(String.Format(SQL.InsertSatelliteRegistration, Funciones.sqlEscape(ProgramCode), Funciones.sqlEscape(CLS_Encryption.Encrypt(SerialKey)), CLS_Encryption.Encrypt(Format(Fecha, SQL.DateFormat))))
        Command.AppendLine(SQL.SqlCodeSystemEnd)
        Command.AppendLine(SQL.SqlCodeSystemBegin2)
        Command.AppendLine(String.Format(SQL.UpdateSatelliteRegistration, Funciones.sqlEscape(CLS_Encryption.Encrypt(SerialKey)), CLS_Encryption.Encrypt(Format(Fecha, SQL.DateFormat)), Funciones.sqlEscape(ProgramCode)))
        SqlHelper.ExecuteNonQuery(Command.ToString(), ConnectionString)
        Return True
    End Function
    ''' <summary>
    ''' Registra un satélite
    ''' </summary>
    Public Function RegisterSatelliteSerialKey(ProgramCode As String, SerialKey As String, ExpirationDate As Date) As Boolean
        If String.IsNullOrEmpty(ProgramCode) Then
            Throw New Exception(XLS.Translation_Required_ProgramCode)
        End If
        If String.IsNullOrEmpty(SerialKey) Then
            Throw New Exception(XLS.Translation_Required_SerialKey)
        End If
        Dim Command As New Text.StringBuilder
        Command.AppendLine(String.Format(SQL.SqlSatelliteCount, Funciones.sqlEscape(ProgramCode)))
        Command.AppendLine(SQL.Satellite_Permanente)
        Command.AppendLine(SQL.SqlCodeSystemBegin)
        ' The batch is the same as in the two-argument overload, with the caller's ExpirationDate
        ' in place of the fixed date.
        Command.AppendLine(String.Format(SQL.InsertSatelliteRegistration, Funciones.sqlEscape(ProgramCode), Funciones.sqlEscape(CLS_Encryption.Encrypt(SerialKey)), CLS_Encryption.Encrypt(Format(ExpirationDate, SQL.DateFormat))))
        Command.AppendLine(SQL.SqlCodeSystemEnd)
        Command.AppendLine(SQL.SqlCodeSystemBegin2)
        Command.AppendLine(String.Format(SQL.UpdateSatelliteRegistration, Funciones.sqlEscape(CLS_Encryption.Encrypt(SerialKey)), CLS_Encryption.Encrypt(Format(ExpirationDate, SQL.DateFormat)), Funciones.sqlEscape(ProgramCode)))
        SqlHelper.ExecuteNonQuery(Command.ToString(), ConnectionString)
        Return True
    End Function

    ''' <summary>
    ''' Elimina un satélite
    ''' </summary>
    Public Function UnRegisterSatellite(ProgramCode As String) As Boolean
        ' The DeleteSatellite template receives the column name from LITERALS as its first
        ' argument and the escaped code as its second. True is returned without looking at rows
        ' affected.
        Dim Command As String = String.Format(SQL.DeleteSatellite, LITERALS.ProgramCode, Funciones.sqlEscape(ProgramCode))
        SqlHelper.ExecuteNonQuery(Command, ConnectionString)
        Return True
    End Function


End Class
End Namespace
