' SQL Server stand-in: the TDS 7.4 wire format (packets, tokens, type encodings) as far as
' System.Data.SqlClient uses it.
Imports System.Net.Sockets
Imports System.Numerics

''' <summary>Packet level: reads whole messages and writes tokens split into packets.</summary>
Public Class TdsChannel
    Public Const PktSqlBatch As Byte = &H1
    Public Const PktRpc As Byte = &H3
    Public Const PktReply As Byte = &H4
    Public Const PktAttention As Byte = &H6
    Public Const PktTransMgr As Byte = &HE
    Public Const PktLogin7 As Byte = &H10
    Public Const PktPreLogin As Byte = &H12

    Private ReadOnly _s As Stream
    Public PacketSize As Integer = 4096
    ''' <summary>The last message asked for a connection reset (a pooled connection taken again).</summary>
    Public ResetRequested As Boolean
    Private ReadOnly _out As New MemoryStream()
    Private _packetId As Byte = 1

    Public Sub New(s As Stream)
        _s = s
    End Sub

    Private Function ReadExact(buf As Byte(), count As Integer) As Boolean
        Dim got = 0
        While got < count
            Dim n = _s.Read(buf, got, count - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ''' <summary>Reads packets until end of message; Nothing when the client has gone.</summary>
    Public Function ReadMessage(ByRef type As Byte) As Byte()
        Dim data As New MemoryStream()
        Dim header(7) As Byte
        Dim first = True
        Do
            If Not ReadExact(header, 8) Then Return Nothing
            type = header(0)
            If first Then ResetRequested = (header(1) And &H18) <> 0 : first = False
            Dim length = (CInt(header(2)) << 8) Or header(3)
            Dim body(length - 9) As Byte
            If length > 8 AndAlso Not ReadExact(body, length - 8) Then Return Nothing
            data.Write(body, 0, length - 8)
            If (header(1) And 1) = 1 Then Exit Do
        Loop
        Return data.ToArray()
    End Function

    ''' <summary>Bytes of the reply being built; full packets are sent as soon as they fill.</summary>
    Public ReadOnly Property Out As MemoryStream
        Get
            Return _out
        End Get
    End Property

    Public Sub FlushFull()
        Dim payload = PacketSize - 8
        If _out.Length < payload * 4 Then Return
        Dim all = _out.ToArray()
        Dim pos = 0
        While all.Length - pos > payload
            SendPacket(all, pos, payload, False)
            pos += payload
        End While
        _out.SetLength(0)
        _out.Write(all, pos, all.Length - pos)
    End Sub

    Public Sub EndMessage()
        Dim payload = PacketSize - 8
        Dim all = _out.ToArray()
        If Environment.GetEnvironmentVariable("SQLSTANDIN_HEXDUMP") = "1" Then Console.WriteLine("reply: " & BitConverter.ToString(all))
        _out.SetLength(0)
        Dim pos = 0
        While all.Length - pos > payload
            SendPacket(all, pos, payload, False)
            pos += payload
        End While
        SendPacket(all, pos, all.Length - pos, True)
        _s.Flush()
        _packetId = 1
    End Sub

    Private Sub SendPacket(data As Byte(), offset As Integer, count As Integer, last As Boolean)
        Dim length = count + 8
        ' The SPID bytes of every packet header are 0, where SQL Server puts the session's SPID
        ' there.
        Dim header As Byte() = {PktReply, CByte(If(last, 1, 0)), CByte(length >> 8), CByte(length And &HFF), 0, 0, _packetId, 0}
        _packetId = CByte((_packetId + 1) And &HFF)
        _s.Write(header, 0, 8)
        _s.Write(data, offset, count)
    End Sub
End Class

''' <summary>Little-endian writer over the reply buffer with the TDS token layouts.</summary>
Public Class TdsWriter
    Public ReadOnly S As MemoryStream
    ' SQL_Latin1_General_CP1_CI_AS
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub New(s As MemoryStream)
        Me.S = s
    End Sub

    Public Sub B(v As Integer)
        S.WriteByte(CByte(v And &HFF))
    End Sub
    Public Sub U16(v As Integer)
        B(v) : B(v >> 8)
    End Sub
    Public Sub I32(v As Integer)
        S.Write(BitConverter.GetBytes(v), 0, 4)
    End Sub
    Public Sub I64(v As Long)
        S.Write(BitConverter.GetBytes(v), 0, 8)
    End Sub
    Public Sub Bytes(v As Byte())
        S.Write(v, 0, v.Length)
    End Sub
    Public Sub BVarChar(v As String)
        v = If(v, "")
        If v.Length > 255 Then v = v.Substring(0, 255)
        B(v.Length) : Bytes(Encoding.Unicode.GetBytes(v))
    End Sub
    Public Sub UsVarChar(v As String)
        v = If(v, "")
        U16(v.Length) : Bytes(Encoding.Unicode.GetBytes(v))
    End Sub

    ''' <summary>Writes a token whose body is prefixed by its 2-byte length.</summary>
    Public Sub Token(tok As Byte, body As Action(Of TdsWriter))
        Dim ms As New MemoryStream()
        body(New TdsWriter(ms))
        B(tok) : U16(CInt(ms.Length)) : Bytes(ms.ToArray())
    End Sub

    Public Sub EnvChangeString(type As Integer, newValue As String, oldValue As String)
        Token(&HE3, Sub(w)
                        w.B(type) : w.BVarChar(newValue) : w.BVarChar(oldValue)
                    End Sub)
    End Sub

    Public Sub EnvChangeBytes(type As Integer, newValue As Byte(), oldValue As Byte())
        Token(&HE3, Sub(w)
                        w.B(type)
                        w.B(newValue.Length) : w.Bytes(newValue)
                        w.B(oldValue.Length) : w.Bytes(oldValue)
                    End Sub)
    End Sub

    Public Sub Done(token As Byte, status As Integer, curCmd As Integer, rowCount As Long)
        B(token) : U16(status) : U16(curCmd) : I64(rowCount)
    End Sub

    Public Sub Message(isError As Boolean, number As Integer, state As Integer, severity As Integer, text As String, procName As String, line As Integer)
        Token(If(isError, &HAA, &HAB), Sub(w)
                                           w.I32(number) : w.B(state) : w.B(severity)
                                           w.UsVarChar(text) : w.BVarChar(Program.ServerName) : w.BVarChar(If(procName, ""))
                                           w.I32(line)
                                       End Sub)
    End Sub

    Public Sub LoginAck()
        Token(&HAD, Sub(w)
                        w.B(1)
                        ' The acknowledged TDS version is fixed at 7.4 whatever the login offered,
                        ' where SQL Server answers with a version both sides support.
                        w.B(&H74) : w.B(0) : w.B(0) : w.B(4)
                        w.BVarChar("Microsoft SQL Server")
                        w.B(15) : w.B(0) : w.B(&H7) : w.B(&HD0)
                    End Sub)
    End Sub
End Class

''' <summary>A column or parameter type as TDS describes it.</summary>
Public Class TdsType
    Public Kind As String          ' int bigint smallint tinyint bit decimal float real datetime datetime2 date time nvarchar varbinary guid
    Public Length As Integer       ' characters / bytes; -1 = max
    Public Precision As Integer
    Public Scale As Integer
    ' A NOT NULL column: SqlClient then reads int, bigint, smallint, tinyint, bit, float, real and
    ' datetime values in their fixed-length form, without a length byte.
    Public NotNull As Boolean

    Public ReadOnly Property IsFixed As Boolean
        Get
            Return NotNull AndAlso (Kind = "int" OrElse Kind = "bigint" OrElse Kind = "smallint" OrElse Kind = "tinyint" OrElse Kind = "bit" OrElse
                                    Kind = "float" OrElse Kind = "real" OrElse Kind = "datetime")
        End Get
    End Property

    Public Sub New(kind As String, Optional length As Integer = 0, Optional precision As Integer = 0, Optional scale As Integer = 0)
        Me.Kind = kind : Me.Length = length : Me.Precision = precision : Me.Scale = scale
    End Sub

    Public ReadOnly Property IsPlp As Boolean
        Get
            Return (Kind = "nvarchar" OrElse Kind = "varbinary") AndAlso (Length < 0 OrElse Length > If(Kind = "nvarchar", 4000, 8000))
        End Get
    End Property

    Public Sub WriteTypeInfo(w As TdsWriter)
        If IsFixed Then
            Select Case Kind
                Case "int" : w.B(&H38)
                Case "bigint" : w.B(&H7F)
                Case "smallint" : w.B(&H34)
                Case "tinyint" : w.B(&H30)
                Case "bit" : w.B(&H32)
                Case "float" : w.B(&H3E)
                Case "real" : w.B(&H3B)
                Case "datetime" : w.B(&H3D)
            End Select
            Return
        End If
        Select Case Kind
            Case "int" : w.B(&H26) : w.B(4)
            Case "bigint" : w.B(&H26) : w.B(8)
            Case "smallint" : w.B(&H26) : w.B(2)
            Case "tinyint" : w.B(&H26) : w.B(1)
            Case "bit" : w.B(&H68) : w.B(1)
            Case "decimal" : w.B(&H6A) : w.B(17) : w.B(Precision) : w.B(Scale)
            Case "float" : w.B(&H6D) : w.B(8)
            Case "real" : w.B(&H6D) : w.B(4)
            Case "datetime" : w.B(&H6F) : w.B(8)
            Case "datetime2" : w.B(&H2A) : w.B(Scale)
            Case "date" : w.B(&H28)
            Case "time" : w.B(&H29) : w.B(Scale)
            Case "guid" : w.B(&H24) : w.B(16)
            Case "varbinary"
                w.B(&HA5) : w.U16(If(IsPlp, &HFFFF, Math.Max(Length, 1)))
            Case Else ' nvarchar
                ' Every nvarchar is described with this one collation, where SQL Server sends each
                ' column's own.
                w.B(&HE7) : w.U16(If(IsPlp, &HFFFF, Math.Max(Length, 1) * 2)) : w.Bytes(TdsWriter.Collation)
        End Select
    End Sub

    Private Shared ReadOnly Day0 As New DateTime(1900, 1, 1)

    Public Sub WriteValue(w As TdsWriter, v As Object)
        Dim isNull = v Is Nothing OrElse TypeOf v Is DBNull
        If IsFixed Then
            ' Written in the nullable form into a buffer, then sent without its length byte.
            If isNull Then v = If(Kind = "datetime", CObj(New DateTime(1900, 1, 1)), CObj(0))
            Dim ms As New MemoryStream()
            Dim t As New TdsType(Kind, Length, Precision, Scale)
            t.WriteValue(New TdsWriter(ms), v)
            Dim bytes = ms.ToArray()
            w.S.Write(bytes, 1, bytes.Length - 1)
            Return
        End If
        Select Case Kind
            Case "int", "bigint", "smallint", "tinyint"
                Dim size = If(Kind = "int", 4, If(Kind = "bigint", 8, If(Kind = "smallint", 2, 1)))
                If isNull Then w.B(0) : Return
                Dim l = Convert.ToInt64(v)
                w.B(size)
                Dim bytes = BitConverter.GetBytes(l)
                w.S.Write(bytes, 0, size)
            Case "bit"
                If isNull Then w.B(0) : Return
                w.B(1) : w.B(If(Convert.ToBoolean(v), 1, 0))
            Case "decimal"
                If isNull Then w.B(0) : Return
                Dim d = Convert.ToDecimal(v)
                Dim scaled = BigInteger.Parse(Decimal.Round(d, Scale).ToString("F" & Scale, Globalization.CultureInfo.InvariantCulture).Replace(".", "").Replace("-", ""))
                w.B(17) : w.B(If(d < 0, 0, 1))
                Dim mag = scaled.ToByteArray()
                Dim buf(15) As Byte
                Array.Copy(mag, buf, Math.Min(16, mag.Length))
                w.Bytes(buf)
            Case "float"
                If isNull Then w.B(0) : Return
                w.B(8) : w.Bytes(BitConverter.GetBytes(Convert.ToDouble(v)))
            Case "real"
                If isNull Then w.B(0) : Return
                w.B(4) : w.Bytes(BitConverter.GetBytes(Convert.ToSingle(v)))
            Case "datetime"
                If isNull Then w.B(0) : Return
                Dim dt = ToDate(v)
                ' Dates before 1753-01-01 are raised to that day, where SQL Server has no such
                ' datetime and raises an out-of-range error.
                If dt < New DateTime(1753, 1, 1) Then dt = New DateTime(1753, 1, 1)
                Dim days = CInt((dt.Date - Day0).TotalDays)
                Dim ticks = CLng(Math.Round(dt.TimeOfDay.Ticks / 10000000.0 * 300))
                If ticks >= 25920000 Then days += 1 : ticks = 0
                w.B(8) : w.I32(days) : w.I32(CInt(ticks))
            Case "datetime2", "time", "date"
                If isNull Then w.B(0) : Return
                Dim len = 0
                If Kind <> "date" Then
                    Dim tod As TimeSpan = If(TypeOf v Is TimeSpan, CType(v, TimeSpan), ToDate(v).TimeOfDay)
                    Dim units = tod.Ticks \ CLng(Math.Pow(10, 7 - Scale))
                    Dim tlen = If(Scale <= 2, 3, If(Scale <= 4, 4, 5))
                    len += tlen
                    Dim tb = BitConverter.GetBytes(units)
                    Dim db As Byte() = Nothing
                    If Kind = "datetime2" Then
                        db = BitConverter.GetBytes(CInt((ToDate(v).Date - DateTime.MinValue).TotalDays))
                        len += 3
                    End If
                    w.B(len) : w.S.Write(tb, 0, tlen)
                    If db IsNot Nothing Then w.S.Write(db, 0, 3)
                Else
                    Dim db = BitConverter.GetBytes(CInt((ToDate(v).Date - DateTime.MinValue).TotalDays))
                    w.B(3) : w.S.Write(db, 0, 3)
                End If
            Case "guid"
                If isNull Then w.B(0) : Return
                Dim g As Guid = If(TypeOf v Is Guid, CType(v, Guid), Guid.Parse(v.ToString()))
                w.B(16) : w.Bytes(g.ToByteArray())
            Case "varbinary"
                Dim data As Byte() = Nothing
                If Not isNull Then data = If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.UTF8.GetBytes(v.ToString()))
                WriteVar(w, data)
            Case Else
                Dim data As Byte() = Nothing
                If Not isNull Then data = Encoding.Unicode.GetBytes(ToText(v))
                WriteVar(w, data)
        End Select
    End Sub

    Private Sub WriteVar(w As TdsWriter, data As Byte())
        If IsPlp Then
            If data Is Nothing Then w.I64(-1) : Return
            w.I64(data.Length)
            If data.Length > 0 Then w.I32(data.Length) : w.Bytes(data)
            w.I32(0)
        Else
            If data Is Nothing Then w.U16(&HFFFF) : Return
            w.U16(data.Length) : w.Bytes(data)
        End If
    End Sub

    Public Shared Function ToDate(v As Object) As DateTime
        If TypeOf v Is DateTime Then Return CType(v, DateTime)
        If TypeOf v Is DateTimeOffset Then Return CType(v, DateTimeOffset).DateTime
        If TypeOf v Is DateOnly Then Return CType(v, DateOnly).ToDateTime(TimeOnly.MinValue)
        Return Convert.ToDateTime(v, Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Shared Function ToText(v As Object) As String
        If TypeOf v Is DateTime Then Return CType(v, DateTime).ToString("yyyy-MM-dd HH:mm:ss.fff")
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

''' <summary>Reads request payloads: parameters of RPC calls with their TYPE_INFO.</summary>
Public Class TdsReader
    Public ReadOnly Data As Byte()
    Public Pos As Integer

    Public Sub New(data As Byte(), Optional pos As Integer = 0)
        Me.Data = data : Me.Pos = pos
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= Data.Length
        End Get
    End Property
    Public Function B() As Integer
        Pos += 1 : Return Data(Pos - 1)
    End Function
    Public Function U16() As Integer
        Dim v = BitConverter.ToUInt16(Data, Pos) : Pos += 2 : Return v
    End Function
    Public Function I32() As Integer
        Dim v = BitConverter.ToInt32(Data, Pos) : Pos += 4 : Return v
    End Function
    Public Function I64() As Long
        Dim v = BitConverter.ToInt64(Data, Pos) : Pos += 8 : Return v
    End Function
    Public Function Take(n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Array.Copy(Data, Pos, r, 0, n) : Pos += n : Return r
    End Function
    Public Function Chars(n As Integer) As String
        Dim s = Encoding.Unicode.GetString(Data, Pos, n * 2) : Pos += n * 2 : Return s
    End Function
    Public Function BVarChar() As String
        Return Chars(B())
    End Function
    Public Function UsVarChar() As String
        Return Chars(U16())
    End Function

    ''' <summary>Skips ALL_HEADERS and returns the transaction descriptor it carried (0 if none).</summary>
    Public Function SkipAllHeaders() As Long
        Dim total = I32()
        Dim headersEnd = Pos - 4 + total
        Dim descriptor As Long = 0
        While Pos < headersEnd
            Dim hlen = I32()
            Dim htype = U16()
            If htype = 2 Then descriptor = BitConverter.ToInt64(Data, Pos)
            Pos += hlen - 6
        End While
        Pos = headersEnd
        Return descriptor
    End Function

    ''' <summary>Reads TYPE_INFO followed by the value; returns the value (DBNull for NULL).</summary>
    Public Function TypedValue(ByRef t As TdsType) As Object
        Dim code = B()
        Select Case code
            Case &H1F : t = New TdsType("int") : Return DBNull.Value
            Case &H30 : t = New TdsType("tinyint") : Return CByte(B())
            Case &H32 : t = New TdsType("bit") : Return B() <> 0
            Case &H34 : t = New TdsType("smallint") : Dim v = BitConverter.ToInt16(Data, Pos) : Pos += 2 : Return v
            Case &H38 : t = New TdsType("int") : Return I32()
            Case &H7F : t = New TdsType("bigint") : Return I64()
            Case &H3B : t = New TdsType("real") : Dim v = BitConverter.ToSingle(Data, Pos) : Pos += 4 : Return v
            Case &H3E : t = New TdsType("float") : Dim v = BitConverter.ToDouble(Data, Pos) : Pos += 8 : Return v
            Case &H3D : t = New TdsType("datetime") : Return ReadDateTime(8)
            Case &H3A : t = New TdsType("datetime") : Return ReadDateTime(4)
            Case &H3C : t = New TdsType("decimal", 0, 19, 4) : Return ReadMoney(8)
            Case &H7A : t = New TdsType("decimal", 0, 10, 4) : Return ReadMoney(4)
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                Dim max = B()
                Dim len = B()
                Select Case code
                    Case &H26 : t = New TdsType(If(max = 8, "bigint", If(max = 2, "smallint", If(max = 1, "tinyint", "int"))))
                    Case &H68 : t = New TdsType("bit")
                    Case &H6D : t = New TdsType(If(max = 4, "real", "float"))
                    Case &H6E : t = New TdsType("decimal", 0, 19, 4)
                    Case &H6F : t = New TdsType("datetime")
                    Case &H24 : t = New TdsType("guid")
                End Select
                If len = 0 Then Return DBNull.Value
                Select Case code
                    Case &H26
                        Select Case len
                            Case 1 : Return CByte(B())
                            Case 2 : Dim v = BitConverter.ToInt16(Data, Pos) : Pos += 2 : Return v
                            Case 4 : Return I32()
                            Case Else : Return I64()
                        End Select
                    Case &H68 : Return B() <> 0
                    Case &H6D
                        If len = 4 Then Dim v = BitConverter.ToSingle(Data, Pos) : Pos += 4 : Return v
                        Dim d = BitConverter.ToDouble(Data, Pos) : Pos += 8 : Return d
                    Case &H6E : Return ReadMoney(len)
                    Case &H6F : Return ReadDateTime(len)
                    Case Else : Return New Guid(Take(16))
                End Select
            Case &H37, &H3F, &H6A, &H6C
                B()
                Dim prec = B(), scale = B()
                t = New TdsType("decimal", 0, prec, scale)
                Dim len = B()
                If len = 0 Then Return DBNull.Value
                Dim sign = B()
                Dim mag = New BigInteger(Take(len - 1), isUnsigned:=True)
                Dim d = CDec(mag.ToString()) / CDec(Math.Pow(10, scale))
                Return If(sign = 0, -d, d)
            Case &H28
                t = New TdsType("date")
                Dim len = B()
                If len = 0 Then Return DBNull.Value
                Return DateTime.MinValue.AddDays(ReadUInt(3))
            Case &H29, &H2A, &H2B
                Dim scale = B()
                t = New TdsType(If(code = &H29, "time", "datetime2"), 0, 0, scale)
                Dim len = B()
                If len = 0 Then Return DBNull.Value
                Dim tlen = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                Dim units = ReadUInt(tlen)
                Dim tod = New TimeSpan(units * CLng(Math.Pow(10, 7 - scale)))
                If code = &H29 Then Return tod
                Dim d = DateTime.MinValue.AddDays(ReadUInt(3)).Add(tod)
                If code = &H2B Then Dim off = BitConverter.ToInt16(Data, Pos) : Pos += 2 : d = d.AddMinutes(off)
                Return d
            Case &HA5, &HAD, &HA7, &HAF, &HE7, &HEF
                Dim max = U16()
                Dim isChar = code = &HA7 OrElse code = &HAF OrElse code = &HE7 OrElse code = &HEF
                ' The five collation bytes are skipped, and non-Unicode text is decoded below as
                ' Latin-1, where SQL Server uses the code page of the sent collation. For
                ' Windows-1252, bytes 0x80 to 0x9F then decode to other characters.
                If isChar Then Pos += 5
                Dim bytes As Byte()
                If max = &HFFFF Then
                    bytes = ReadPlp()
                Else
                    Dim len = U16()
                    bytes = If(len = &HFFFF, Nothing, Take(len))
                End If
                Dim unicode = code = &HE7 OrElse code = &HEF
                Dim chars = If(unicode, max \ 2, max)
                If isChar Then
                    t = New TdsType("nvarchar", If(max = &HFFFF, -1, chars))
                    If bytes Is Nothing Then Return DBNull.Value
                    Return If(unicode, Encoding.Unicode.GetString(bytes), Encoding.Latin1.GetString(bytes))
                End If
                t = New TdsType("varbinary", If(max = &HFFFF, -1, max))
                If bytes Is Nothing Then Return DBNull.Value
                Return bytes
            Case &H23, &H63, &H22
                Dim max = I32()
                If code <> &H22 Then Pos += 5
                Dim len = I32()
                Dim bytes As Byte() = If(len = -1, Nothing, Take(len))
                If code = &H22 Then
                    t = New TdsType("varbinary", -1)
                    Return If(bytes Is Nothing, DBNull.Value, bytes)
                End If
                t = New TdsType("nvarchar", -1)
                If bytes Is Nothing Then Return DBNull.Value
                Return If(code = &H63, Encoding.Unicode.GetString(bytes), Encoding.Latin1.GetString(bytes))
            Case Else
                ' xml, sql_variant and table-valued parameters have no case and end here, though
                ' SQL Server accepts them as RPC parameters.
                Throw New NotSupportedException("TDS type 0x" & code.ToString("X2") & " is not supported by the stand-in")
        End Select
    End Function

    Private Function ReadUInt(n As Integer) As Long
        Dim v As Long = 0
        For i = 0 To n - 1
            v = v Or (CLng(Data(Pos + i)) << (8 * i))
        Next
        Pos += n
        Return v
    End Function

    Private Function ReadDateTime(len As Integer) As DateTime
        If len = 4 Then
            Dim days = U16(), mins = U16()
            Return New DateTime(1900, 1, 1).AddDays(days).AddMinutes(mins)
        End If
        ' A datetime counts 1/300 s; MariaDB keeps DATETIME(3), so the value is taken to the millisecond it is stored
        ' as: read back and sent again (a data adapter's original values), it is the same 1/300 s and compares equal.
        Dim d = I32(), t = I32()
        Return New DateTime(1900, 1, 1).AddDays(d).AddMilliseconds(Math.Round(t * 10.0 / 3))
    End Function

    Private Function ReadMoney(len As Integer) As Decimal
        If len = 4 Then Return I32() / 10000D
        Dim hi = I32(), lo = CUInt(I32() And &HFFFFFFFFL)
        Return ((CLng(hi) << 32) Or lo) / 10000D
    End Function

    Private Function ReadPlp() As Byte()
        Dim total = I64()
        If total = -1 Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim chunk = I32()
            If chunk = 0 Then Exit Do
            ms.Write(Data, Pos, chunk) : Pos += chunk
        Loop
        Return ms.ToArray()
    End Function
End Class
