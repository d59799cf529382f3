' SQL Server stand-in: T-SQL data types, their MariaDB column/CAST forms and their TDS forms.
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Public Class SqlType
    Public Name As String        ' lower-case T-SQL name: int, nvarchar, decimal ...
    Public Length As Integer     ' characters/bytes; -1 = max; 0 = not given
    Public Precision As Integer
    Public Scale As Integer

    Public Sub New(name As String, Optional length As Integer = 0, Optional precision As Integer = 0, Optional scale As Integer = 0)
        Me.Name = name.ToLowerInvariant() : Me.Length = length : Me.Precision = precision : Me.Scale = scale
        Select Case Me.Name
            Case "decimal", "numeric", "dec"
                If Me.Name = "dec" Then Me.Name = "decimal"
                If Me.Precision = 0 Then Me.Precision = 18
            Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary"
                ' A missing length becomes 1, as in a T-SQL declaration, even for CAST and
                ' CONVERT, where SQL Server uses 30.
                If Me.Length = 0 Then Me.Length = 1
            Case "float"
                If Me.Precision > 0 AndAlso Me.Precision <= 24 Then Me.Name = "real"
            Case "rowversion" : Me.Name = "timestamp"
            Case "sysname" : Me.Name = "nvarchar" : Me.Length = 128
            Case "integer" : Me.Name = "int"
        End Select
    End Sub

    Public Shared Function FromRef(dt As DataTypeReference) As SqlType
        If dt Is Nothing Then Return New SqlType("sql_variant")
        Dim name = dt.Name.BaseIdentifier.Value
        Dim nums As New List(Of Integer)
        Dim sdt = TryCast(dt, ParameterizedDataTypeReference)
        If sdt IsNot Nothing Then
            For Each p In sdt.Parameters
                If TypeOf p Is MaxLiteral Then
                    nums.Add(-1)
                Else
                    Dim v As Integer
                    nums.Add(If(Integer.TryParse(p.Value, v), v, 0))
                End If
            Next
        End If
        Dim lname = name.ToLowerInvariant()
        Select Case lname
            Case "decimal", "numeric", "dec"
                Return New SqlType(lname, 0, If(nums.Count > 0, nums(0), 18), If(nums.Count > 1, nums(1), 0))
            Case "float"
                Return New SqlType(lname, 0, If(nums.Count > 0, nums(0), 53))
            Case "datetime2", "time", "datetimeoffset"
                Return New SqlType(lname, 0, 0, If(nums.Count > 0, nums(0), 7))
            Case Else
                Return New SqlType(lname, If(nums.Count > 0, nums(0), 0))
        End Select
    End Function

    ''' <summary>Parses a type written as text, such as "nvarchar(50)" or "decimal(9,2)".</summary>
    Public Shared Function Parse(text As String) As SqlType
        text = text.Trim().Trim("["c, "]"c)
        Dim name = text, args As String() = {}
        Dim i = text.IndexOf("("c)
        If i > 0 Then
            name = text.Substring(0, i).Trim().Trim("["c, "]"c)
            args = text.Substring(i + 1).TrimEnd(")"c, " "c).Split(","c)
        End If
        Dim n = args.Select(Function(a) If(a.Trim().Equals("max", StringComparison.OrdinalIgnoreCase), -1, CInt(Val(a)))).ToList()
        Select Case name.ToLowerInvariant()
            Case "decimal", "numeric", "dec" : Return New SqlType(name, 0, If(n.Count > 0, n(0), 18), If(n.Count > 1, n(1), 0))
            Case "float" : Return New SqlType(name, 0, If(n.Count > 0, n(0), 53))
            Case "datetime2", "time", "datetimeoffset" : Return New SqlType(name, 0, 0, If(n.Count > 0, n(0), 7))
            Case Else : Return New SqlType(name, If(n.Count > 0, n(0), 0))
        End Select
    End Function

    Public Overrides Function ToString() As String
        Select Case Name
            Case "decimal", "numeric" : Return $"{Name}({Precision},{Scale})"
            Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary"
                Return $"{Name}({If(Length < 0, "max", Length.ToString())})"
            Case "datetime2", "time", "datetimeoffset" : Return $"{Name}({Scale})"
            Case Else : Return Name
        End Select
    End Function

    ''' <summary>s = text, i = integer, n = other number, d = date/time, b = binary, g = guid, u = unknown.</summary>
    Public ReadOnly Property Cls As Char
        Get
            Select Case Name
                Case "char", "varchar", "nchar", "nvarchar", "text", "ntext", "xml", "sysname" : Return "s"c
                Case "int", "bigint", "smallint", "tinyint", "bit" : Return "i"c
                Case "decimal", "numeric", "money", "smallmoney", "float", "real" : Return "n"c
                Case "datetime", "smalldatetime", "datetime2", "date", "time", "datetimeoffset" : Return "d"c
                Case "binary", "varbinary", "image", "timestamp" : Return "b"c
                Case "uniqueidentifier" : Return "g"c
                Case Else : Return "u"c
            End Select
        End Get
    End Property

    ''' <summary>The MariaDB column type.</summary>
    Public Function ColumnDdl(Optional identity As Boolean = False) As String
        Select Case Name
            Case "int" : Return "INT"
            Case "bigint" : Return "BIGINT"
            Case "smallint" : Return "SMALLINT"
            Case "tinyint" : Return "TINYINT UNSIGNED"
            Case "bit" : Return "TINYINT(1)"
            Case "decimal", "numeric"
                ' Whole numbers up to 18 digits are BIGINT so that IDENTITY and foreign keys work;
                ' the declared type is kept in the column comment and reported to clients.
                If Scale = 0 AndAlso Precision <= 18 Then Return "BIGINT"
                Return $"DECIMAL({Math.Min(Precision, 65)},{Scale})"
            Case "money" : Return "DECIMAL(19,4)"
            Case "smallmoney" : Return "DECIMAL(10,4)"
            Case "float" : Return "DOUBLE"
            Case "real" : Return "FLOAT"
            Case "datetime", "smalldatetime" : Return "DATETIME(3)"
            Case "datetime2", "datetimeoffset" : Return $"DATETIME({Math.Min(Scale, 6)})"
            Case "date" : Return "DATE"
            Case "time" : Return $"TIME({Math.Min(Scale, 6)})"
            Case "char", "nchar"
                Return If(Length < 0 OrElse Length > 255, "TEXT", $"CHAR({Length})")
            Case "varchar", "nvarchar"
                If Length < 0 Then Return "LONGTEXT"
                Return If(Length > 1000, "TEXT", $"VARCHAR({Length})")
            Case "text", "ntext", "xml", "sql_variant" : Return "LONGTEXT"
            Case "binary" : Return If(Length < 0 OrElse Length > 255, "BLOB", $"BINARY({Length})")
            Case "varbinary"
                If Length < 0 Then Return "LONGBLOB"
                Return If(Length > 1000, "BLOB", $"VARBINARY({Length})")
            Case "image" : Return "LONGBLOB"
            Case "timestamp" : Return "BIGINT"
            Case "uniqueidentifier" : Return "CHAR(36)"
            Case "hierarchyid", "geography", "geometry" : Return "LONGBLOB"
            Case Else : Throw New TSqlError(2715, $"Column, parameter, or variable: Cannot find data type {Name}.")
        End Select
    End Function

    ''' <summary>The MariaDB CAST target.</summary>
    Public Function CastTarget() As String
        Select Case Name
            Case "int", "bigint", "smallint", "tinyint", "bit", "timestamp" : Return "SIGNED"
            Case "decimal", "numeric" : Return $"DECIMAL({Math.Min(Precision, 65)},{Scale})"
            Case "money" : Return "DECIMAL(19,4)"
            Case "smallmoney" : Return "DECIMAL(10,4)"
            Case "float", "real" : Return "DOUBLE"
            Case "datetime", "smalldatetime" : Return "DATETIME(3)"
            Case "datetime2", "datetimeoffset" : Return $"DATETIME({Math.Min(Scale, 6)})"
            Case "date" : Return "DATE"
            Case "time" : Return $"TIME({Math.Min(Scale, 6)})"
            Case "char", "varchar", "nchar", "nvarchar"
                Return If(Length > 0, $"CHAR({Length})", "CHAR")
            Case "binary", "varbinary", "image" : Return If(Length > 0, $"BINARY({Length})", "BINARY")
            Case "uniqueidentifier" : Return "CHAR(36)"
            Case Else : Return "CHAR"
        End Select
    End Function

    Public Function ToTds() As TdsType
        Select Case Name
            Case "int", "bigint", "smallint", "tinyint", "bit" : Return New TdsType(Name)
            Case "decimal", "numeric" : Return New TdsType("decimal", 0, Math.Min(Precision, 38), Math.Min(Scale, 38))
            Case "money" : Return New TdsType("decimal", 0, 19, 4)
            Case "smallmoney" : Return New TdsType("decimal", 0, 10, 4)
            Case "float" : Return New TdsType("float")
            Case "real" : Return New TdsType("real")
            Case "datetime", "smalldatetime" : Return New TdsType("datetime")
            ' A datetimeoffset is sent as datetime2, so the client gets no offset, where SQL
            ' Server sends the datetimeoffset type.
            Case "datetime2", "datetimeoffset" : Return New TdsType("datetime2", 0, 0, Math.Min(Scale, 7))
            Case "date" : Return New TdsType("date")
            Case "time" : Return New TdsType("time", 0, 0, Math.Min(Scale, 7))
            Case "binary", "varbinary", "image", "timestamp" : Return New TdsType("varbinary", If(Name = "image", -1, Length))
            Case "uniqueidentifier" : Return New TdsType("guid")
            Case "text", "ntext", "xml", "sql_variant" : Return New TdsType("nvarchar", -1)
            Case Else : Return New TdsType("nvarchar", Length)
        End Select
    End Function

    ''' <summary>Converts a value to this type, as assigning it to a variable of this type does.</summary>
    Public Function Coerce(v As Object) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        Dim inv = Globalization.CultureInfo.InvariantCulture
        Try
            Select Case Cls
                Case "s"c
                    Dim s = TdsType.ToText(v)
                    If TypeOf v Is Guid Then s = v.ToString().ToUpperInvariant()
                    ' Text is cut to the length, but char and nchar values are not padded with
                    ' spaces as SQL Server pads them.
                    If Length > 0 AndAlso s.Length > Length Then s = s.Substring(0, Length)
                    Return s
                Case "i"c
                    If Name = "bit" Then
                        ' Any other string, such as 'abc', gives false instead of SQL Server's
                        ' conversion error.
                        If TypeOf v Is String Then Return v.ToString().Trim() = "1" OrElse v.ToString().Trim().Equals("true", StringComparison.OrdinalIgnoreCase)
                        Return Convert.ToDouble(v) <> 0
                    End If
                    ' CLng rounds half to even, so '2.5' gives 2, where SQL Server rejects a
                    ' string with a fraction for an integer type. No range check follows, so 300
                    ' stays 300 for tinyint instead of raising an overflow error.
                    If TypeOf v Is String Then Return CLng(Decimal.Parse(v.ToString().Trim(), inv))
                    If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
                    Return Convert.ToInt64(Math.Truncate(Convert.ToDecimal(v)))
                Case "n"c
                    If Name = "float" OrElse Name = "real" Then Return Convert.ToDouble(v, inv)
                    If TypeOf v Is Boolean Then Return If(CBool(v), 1D, 0D)
                    ' Decimal.Round rounds half to even, so 2.5 into decimal(5,0) gives 2 where
                    ' SQL Server gives 3, and digits beyond the precision raise no overflow.
                    Return Decimal.Round(Convert.ToDecimal(v, inv), Math.Max(Scale, If(Name.Contains("money"), 4, 0)))
                Case "d"c
                    If TypeOf v Is String Then Return DateTime.Parse(v.ToString(), inv)
                    If TypeOf v Is TimeSpan Then Return DateTime.MinValue.Add(CType(v, TimeSpan))
                    Return TdsType.ToDate(v)
                Case "g"c
                    If TypeOf v Is Guid Then Return v
                    Return Guid.Parse(v.ToString())
                Case "b"c
                    If TypeOf v Is Byte() Then Return v
                    If TypeOf v Is String Then Return Encoding.UTF8.GetBytes(CStr(v))
                    ' A number becomes 8 little-endian bytes, so 1 gives 01 00 00 00 00 00 00 00,
                    ' where SQL Server gives the big-endian bytes of its own type, 0x00000001 for
                    ' an int.
                    Return BitConverter.GetBytes(Convert.ToInt64(v))
                Case Else
                    Return v
            End Select
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Throw New TSqlError(245, $"Conversion failed when converting the value '{TdsType.ToText(v)}' to data type {Name}.")
        End Try
    End Function
End Class
