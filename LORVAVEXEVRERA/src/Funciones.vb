Imports DevExpress.XtraEditors
Imports System.Data.OleDb
Imports System.IO
Imports SpreadsheetGear
Imports ClosedXML.Excel
Imports System.Net.Mail
Imports System.Text
Imports System.Data.SqlClient

Public NotInheritable Class Funciones
    Public Const WM_SetRedraw = &HB

    ' Comparison operators of a filter condition, written as they go into the SQL (eBook CTRL_FILTRO).
    Public Const OPERADOR_IGUAL As String = "="
    Public Const OPERADOR_MAYOR As String = ">"
    Public Const OPERADOR_MENOR_IGUAL As String = "<="
    Public Const OPERADOR_MAYOR_IGUAL As String = ">="
    Public Const OPERADOR_DISTINTO As String = "<>"
    ' Field types of a filter condition (the SQL type names of the book's fields).
    Public Const const_tipo_fecha As String = "DATE"
    Public Const const_tipo_entero As String = "INT"
    ' Name of the table of values offered by F4 on a filter condition.
    Public Const TABLE_EST As String = "TAB_EST"
    Public Declare Auto Function SendMessage Lib "user32.DLL" (ByVal hWnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32

    Public Shared Function mod_path_(ByVal path As String) As String
        path = Trim(path)

        Select Case Right(path, 1) <> "\"
            Case True
                mod_path_ = Trim(path) & "\"
            Case False
                mod_path_ = Trim(path)
        End Select
    End Function

    ''' <summary>
    ''' Permite codificar las contraseñas 
    ''' </summary>
    ''' <param name="txt">Cadena de texto </param>
    ''' <returns>Regresa una cadena codificada</returns>
    ''' <remarks></remarks>
    Public Shared Function Codifica_(ByVal txt As String) As String
        Dim i As Integer
        Dim Encrypt_char() As Char = String.Empty
        Dim NewVal As Integer = 121

        If txt.Length > 0 Then
            Encrypt_char = txt.ToCharArray
            Array.Reverse(Encrypt_char)

            For i = 0 To Encrypt_char.Length - 1
                Encrypt_char(i) = Chr(Asc(Encrypt_char(i)) + NewVal)
                NewVal += 1
            Next
        End If
        Codifica_ = New String(Encrypt_char)
    End Function

    ''' <summary>
    ''' Permite decodificar un texto ya codificado
    ''' </summary>
    ''' <param name="txt">Texto codificado</param>
    ''' <returns>Regresa una cadena ya decodificada</returns>
    ''' <remarks></remarks>
    Public Shared Function Decodifica_(ByVal txt As String) As String
        Dim Desencr_char() As Char = Nothing
        Dim NewVal As Integer = 121
        Dim i As Integer

        If txt.Length > 0 Then
            Desencr_char = txt.ToCharArray

            For i = 0 To Desencr_char.Length - 1
                Desencr_char(i) = Chr(Asc(Desencr_char(i)) - NewVal)
                NewVal += 1
            Next
            Array.Reverse(Desencr_char)
        End If

        Decodifica_ = New String(Desencr_char)
    End Function

    ''' <summary>
    ''' Inusuala las entradas generadas por el sistema
    ''' </summary>
    ''' <param name="mUser">Objeto Usuario Actual</param>
    ''' <param name="Mensaje">Mensaje que se va a guardar</param>
    ''' <param name="Tipo">Tipo de mensaje 1=Entrada; 2=Salida; 3=Bitacora-Usuarios; 4=Bloqueo; 5=Login; 6=Accesos</param>
    ''' <returns>Regresa un valor que indica el exito o fracaso de la operacion; 0=Sin exito; 1=Exito</returns>
    ''' <remarks></remarks>
    Public Shared Function push_bitacora_(ByVal mUser As Classes.CLS_USUARIO, ByVal Mensaje As String, ByVal Tipo As Integer) As Integer
        Try
            If mUser Is Nothing Then Exit Try

            If Mensaje Is Nothing Then
                Mensaje = String.Empty
            End If

            Dim Query As String = "INSERT INTO [TBL_BITACORA] (" & _
                                  "[usrId],[Fecha],[Hora],[Tipo],[Mensaje],[Equipo],[Usr_SO]) VALUES(" & _
                                  mUser.ID.ToString & ",GetDate(),'" & Date.Now.ToShortTimeString & "'," & _
                                  Tipo.ToString & ",'" & _
                                  sqlEscape(Mensaje) & "','" & _
                                  SystemInformation.ComputerName & "',SYSTEM_USER)"
            Try
                push_bitacora_ = DataAccess.SqlHelper.ExecuteNonQuery(Query, [GLOBAL].CONFIG.CONN_STRING_SIST)
            Catch
                push_bitacora_ = 0
            End Try
        Catch ex As System.Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Inusuala las entradas generadas por el sistema 
    ''' </summary>
    ''' <param name="mUser">Objeto Usuario Actual</param>
    ''' <param name="eEx">Mensaje que se va a guardar</param>
    ''' <returns>Regresa un valor que indica el exito o fracaso de la operacion; 0=Sin exito; 1=Exito</returns>
    ''' <remarks></remarks>
    Public Shared Function push_error_(ByVal mUser As Classes.CLS_USUARIO, ByVal eEx As Exception) As Integer
        Try
            Dim x As String = eEx.StackTrace.Substring(eEx.StackTrace.LastIndexOf(" ")).Trim
            Dim Query As String = "INSERT INTO [TBL_BITACORA] (" & _
                                  "[usrId],[Fecha],[Hora],[Tipo],[Mensaje],[Equipo],[Usr_SO]) VALUES(" & _
                                  mUser.ID.ToString & ",GetDate(),'" & Date.Now.ToShortTimeString & "',6,'" & _
                                  Format(Date.Now, "dd/MM/yyyy") & " " & vbTab & _
                                  sqlEscape(eEx.TargetSite.Name) & vbTab & " " & _
                                  sqlEscape(x) & vbTab & _
                                  sqlEscape(eEx.Message) & "','" & _
                                  SystemInformation.ComputerName & "',SYSTEM_USER)"

            push_error_ = DataAccess.SqlHelper.ExecuteNonQuery(Query, [GLOBAL].CONFIG.CONN_STRING_SIST)
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Function

    '''<summary>
    ''' Obtiene la información de los respaldos de la bitacora 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getRespaldosBitacoraInfo_() As DataTable
        getRespaldosBitacoraInfo_ = Nothing

        Try
            Dim Respaldos As DataTable = DataAccess.SqlHelper.ExecuteDatatable("SELECT [Id],[Usr],[Equipo],[SO],[UserLogin],[Fecha],[Hora],[FhaRestauracion],[FhaRespaldo],[Archivo] FROM [TBL_BITACORA_RESPALDOS] ORDER By [Fecha] Desc,[Hora] Desc", [GLOBAL].CONFIG.CONN_STRING_SIST)
            getRespaldosBitacoraInfo_ = Respaldos
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Obtiene la fecha del último respaldo de la bitácora 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getLastBackupBitacoraInfo_() As DataTable
        Dim Respaldos As DataTable
        getLastBackupBitacoraInfo_ = Nothing

        Try
            Respaldos = DataAccess.SqlHelper.ExecuteDatatable("SELECT [Id],[Usr],[Equipo],[SO],[UserLogin],[Fecha],[Hora],[FhaRestauracion],[FhaRespaldo],[Archivo] FROM [TBL_BITACORA_RESPALDOS] ORDER By [ID] DESC", [GLOBAL].CONFIG.CONN_STRING_SIST)
            getLastBackupBitacoraInfo_ = Respaldos
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Recorta una cadena dependiendo del tamaño máximo especificado
    ''' </summary>
    ''' <param name="String_">Cadena de texto</param>
    ''' <param name="MaxLength_">Tamaño máximo que debe tener la cadena de salida</param>
    ''' <param name="ExtraString_">Cadena adicional que se debe obtener con el string recortado 
    ''' (Se recortará Max Length - ExtraString length)</param>
    ''' <returns>Devuelve una cadena tan larga como se haya requerido en MaxLength</returns>
    Public Shared Function StringLimit(String_ As String, MaxLength_ As Integer, ExtraString_ As String) As String
        StringLimit = StringLimit(String_, MaxLength_, ExtraString_, eStringLimitMethod.CutAtEnd)
    End Function

    ''' <summary>
    ''' Recorta una cadena dependiendo del tamaño máximo especificado
    ''' </summary>
    ''' <param name="String_">Cadena de texto</param>
    ''' <param name="MaxLength_">Tamaño máximo que debe tener la cadena de salida</param>
    ''' <param name="ExtraString_">Cadena adicional que se debe obtener con el string recortado 
    ''' (Se recortará Max Length - ExtraString length)</param>
    ''' <returns>Devuelve una cadena tan larga como se haya requerido en MaxLength</returns>
    Public Shared Function StringLimit(String_ As String, MaxLength_ As Integer, ExtraString_ As String, Method As eStringLimitMethod) As String
        Try
            If String_ Is Nothing Then
                Return Nothing
            ElseIf String_.ToString.Length <= 0 Then
                Return String_
            ElseIf MaxLength_ <= 0 Then
                Return String.Empty
            End If

            Dim ExtraString As String = Nothing

            Dim ReturnValue As String = String_.ToString.Substring(0, Math.Min(String_.ToString.Length, MaxLength_))

            Select Case Method
                Case eStringLimitMethod.CutAtStart
                    ReturnValue = String_.ToString.Substring(String_.ToString.Length - Math.Min(String_.ToString.Length, MaxLength_), Math.Min(String_.ToString.Length, MaxLength_))

                    If ExtraString_ IsNot Nothing AndAlso ReturnValue.Length < String_.ToString.Length Then
                        ExtraString = ExtraString_.ToString.Substring(0, Math.Min(ExtraString_.ToString.Length, MaxLength_))
                        ReturnValue = ExtraString & ReturnValue.Substring(ExtraString.Length, ReturnValue.Length - ExtraString.Length)
                    End If

                Case eStringLimitMethod.CutInHalf
                    Dim StartNumChars As Integer = Math.Ceiling(Math.Min(String_.ToString.Length, MaxLength_) / 2)
                    Dim EndNumChars As Integer = Math.Min(String_.ToString.Length, MaxLength_) - StartNumChars
                    ReturnValue = String_.ToString.Substring(0, StartNumChars) & String_.ToString.Substring(String_.ToString.Length - EndNumChars, EndNumChars)

                    If ExtraString_ IsNot Nothing AndAlso ReturnValue.Length < String_.ToString.Length Then
                        ExtraString = ExtraString_.ToString.Substring(0, Math.Min(ExtraString_.ToString.Length, MaxLength_))
                        Dim InsertAt As Integer = Math.Ceiling((ReturnValue.Length - ExtraString.Length) / 2)
                        ReturnValue = ReturnValue.Insert(InsertAt, ExtraString)
                        ReturnValue = ReturnValue.Remove(InsertAt + ExtraString.Length, ExtraString.Length)
                    End If

                Case Else
                    ReturnValue = String_.ToString.Substring(0, Math.Min(String_.ToString.Length, MaxLength_))

                    If ExtraString_ IsNot Nothing AndAlso ReturnValue.Length < String_.ToString.Length Then
                        ExtraString = ExtraString_.ToString.Substring(0, Math.Min(ExtraString_.ToString.Length, MaxLength_))
                        ReturnValue = ReturnValue.Substring(0, ReturnValue.Length - ExtraString.Length) & ExtraString
                    End If
            End Select

            Return ReturnValue
        Catch ex As Exception
            Throw New Exception(String.Format("Error in ProtedCodeUtils.StringLimit: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Elimina los caracteres que no sean parte de la codificación indicada (por defecto a UTF8).
    ''' NOTA: No hay caracteres que sean invalidos para UTF8
    ''' </summary>
    ''' <param name="Str">Cadena de texto</param>
    ''' <returns>Devuelve una cadena que contiene sólo letras y dígitos</returns>
    Public Shared Function RemoveSpecialCharacters(Str As String) As String
        Dim ReturnValue As String = String.Empty

        Try
            If Not IsDBNull(Str) AndAlso Not String.IsNullOrWhiteSpace(Str) Then
                Dim ByteArray() As Byte = System.Text.Encoding.GetEncoding("UTF-8").GetBytes(Str)
                Dim UtfString As String = System.Text.Encoding.UTF8.GetString(ByteArray)

                ' Remove special characters
                Dim VerifyValidChars As New Text.RegularExpressions.Regex("[^0-9a-zA-Z]")
                ReturnValue = VerifyValidChars.Replace(UtfString, String.Empty)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error in ProtedCodeUtils.OnlyValidBDCharacters: {0}", ex.Message))
        End Try

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Divide una fecha dada en N segmentos
    ''' </summary>
    ''' <param name="StartDate">Fecha de inicio</param>
    ''' <param name="EndDate">Fecha de fin</param>
    ''' <param name="Segments">Número de segmentos en que se desea dividir la fecha</param>
    ''' <param name="SplitMode">Modo de división</param>
    ''' <returns>Devuelve un DataTable con las columnas StartDate y EndDate que son fechas seguidas</returns>
    Public Shared Function SplitDate(StartDate As DateTime, EndDate As DateTime, Segments As Integer, SplitMode As eSplitDateMode) As DataTable
        Dim SplitMode_ As eSplitDateMode = eSplitDateMode.None
        Dim SplitModeValue As Integer = 1

        Try
            StartDate = New DateTime(StartDate.Year, StartDate.Month, StartDate.Day, StartDate.Hour, StartDate.Minute, StartDate.Second)
            EndDate = New DateTime(EndDate.Year, EndDate.Month, EndDate.Day, EndDate.Hour, EndDate.Minute, EndDate.Second)

            Dim ShiftSeconds As Boolean = StartDate.TimeOfDay.TotalSeconds > 1 OrElse EndDate.TimeOfDay.TotalSeconds > 1
            Dim ShiftDate As Boolean = False


            Dim Shift_Date_ As Boolean

            Shift_Date_ = Not ShiftSeconds AndAlso Not ShiftDate

            If Shift_Date_ Then
                StartDate = StartDate.Date
                EndDate = EndDate.Date
            End If

            If StartDate.Date = EndDate.Date AndAlso EndDate.TimeOfDay.TotalSeconds < 1 OrElse Not ShiftDate AndAlso (Not ShiftSeconds OrElse EndDate.TimeOfDay.TotalSeconds < 1) Then
                ShiftDate = True
                EndDate = EndDate.Date.AddDays(1).AddSeconds(-1)
            End If


            If StartDate > EndDate Then Throw New Exception("Date out of range: Start date must be less than or equal to End date")


            ' TotalDuration
            Dim TotalSeconds As Long = DateDiff(DateInterval.Second, StartDate, EndDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
            '=====================================================================
            ' TotalMinutes
            Dim TotalMinutes As Long = DateDiff(DateInterval.Minute, StartDate.AddSeconds(-StartDate.Second), EndDate.AddSeconds(-EndDate.Second), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + _
                                       If(StartDate.TimeOfDay.TotalSeconds > 0 OrElse EndDate.TimeOfDay.TotalSeconds > 0, 1, 0)
            '=====================================================================


            '=====================================================================
            ' TotalHours
            Dim TotalHours As Long = DateDiff(DateInterval.Hour, StartDate.AddMinutes(-StartDate.Minute).AddSeconds(-StartDate.Second), _
                                                                 EndDate.AddMinutes(-EndDate.Minute).AddSeconds(-EndDate.Second), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + _
                                       If(StartDate.TimeOfDay.TotalMinutes > 0 OrElse EndDate.TimeOfDay.TotalMinutes > 0, 1, 0)
            '=====================================================================


            '=====================================================================
            ' TotalDays
            Dim TotalDays As Long = DateDiff(DateInterval.Day, StartDate.Date, EndDate.Date, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + _
                                    If(StartDate.TimeOfDay.TotalHours > 0 OrElse EndDate.TimeOfDay.TotalHours > 0, 1, 0)
            '=====================================================================


            '=====================================================================
            ' TotalWeeks
            Dim TotalWeeks As Long = CType(Math.Ceiling(DateDiff(DateInterval.Day, StartDate.Date.AddDays(-StartDate.DayOfWeek), EndDate.Date.AddDays(7 - (EndDate.DayOfWeek + 1))) / 7), Long)
            '=====================================================================


            '=====================================================================
            ' TotalMonths
            Dim TotalMonths As Long = 0
            Dim MonthIterator As New DateTime(StartDate.Year, StartDate.Month, 1)

            Do While MonthIterator < EndDate
                MonthIterator = MonthIterator.AddMonths(1)
                TotalMonths += 1
            Loop
            '=====================================================================


            '=====================================================================
            '// TotalYears
            Dim TotalYears As Long = 0

            For i As Integer = StartDate.Year To EndDate.Year
                TotalYears += 1
            Next i

            SplitMode_ = eSplitDateMode.None
            SplitModeValue = 1

            If Segments > 1 Then

                Select Case SplitMode
                    Case eSplitDateMode.None
                        SplitMode_ = eSplitDateMode.None
                        SplitModeValue = 0

                    Case eSplitDateMode.Auto

                        '// No tiene sentido seguir calculando si alguno de estos valores fue excedido
                        If Segments <= TotalYears AndAlso
                           TotalYears > 1 AndAlso
                           TotalMonths > 1 AndAlso
                           TotalWeeks > 1 AndAlso
                           TotalDays > 1 AndAlso
                           TotalHours > 24 AndAlso
                           TotalMinutes > 60 AndAlso
                           TotalSeconds > 60 Then
                            SplitMode_ = eSplitDateMode.Years
                            SplitModeValue = TotalYears

                        ElseIf Segments <= TotalMonths AndAlso
                           TotalMonths > 1 AndAlso
                           TotalWeeks > 1 AndAlso
                           TotalDays > 1 AndAlso
                           TotalHours > 24 AndAlso
                           TotalMinutes > 60 AndAlso
                           TotalSeconds > 60 Then
                            SplitMode_ = eSplitDateMode.Months
                            SplitModeValue = TotalMonths

                        ElseIf Segments <= TotalWeeks AndAlso
                           TotalWeeks > 1 AndAlso
                           TotalDays > 1 AndAlso
                           TotalHours > 24 AndAlso
                           TotalMinutes > 60 AndAlso
                           TotalSeconds > 60 Then
                            SplitMode_ = eSplitDateMode.Weeks
                            SplitModeValue = TotalWeeks

                        ElseIf Segments <= TotalDays AndAlso
                           TotalDays > 1 AndAlso
                           TotalHours > 24 AndAlso
                           TotalMinutes > 60 AndAlso
                           TotalSeconds > 60 Then
                            SplitMode_ = eSplitDateMode.Days
                            SplitModeValue = TotalDays

                        ElseIf Segments <= TotalHours AndAlso
                               TotalHours > 1 AndAlso
                               TotalMinutes > 60 AndAlso
                               TotalSeconds > 60 Then
                            SplitMode_ = eSplitDateMode.Hours
                            SplitModeValue = TotalHours

                        ElseIf Segments <= TotalMinutes AndAlso
                               TotalMinutes > 1 AndAlso
                               TotalSeconds > 60 Then
                            SplitMode_ = eSplitDateMode.Minutes
                            SplitModeValue = TotalMinutes

                        ElseIf Segments <= TotalSeconds Then
                            SplitMode_ = eSplitDateMode.Seconds
                            SplitModeValue = TotalSeconds
                        End If

                    Case eSplitDateMode.Seconds
                        SplitMode_ = eSplitDateMode.Seconds
                        SplitModeValue = TotalSeconds

                    Case eSplitDateMode.Minutes
                        SplitMode_ = eSplitDateMode.Minutes
                        SplitModeValue = TotalMinutes

                    Case eSplitDateMode.Hours
                        SplitMode_ = eSplitDateMode.Hours
                        SplitModeValue = TotalHours

                    Case eSplitDateMode.Days
                        SplitMode_ = eSplitDateMode.Days
                        SplitModeValue = TotalDays

                    Case eSplitDateMode.Weeks
                        SplitMode_ = eSplitDateMode.Weeks
                        SplitModeValue = TotalWeeks

                    Case eSplitDateMode.Months
                        SplitMode_ = eSplitDateMode.Months
                        SplitModeValue = TotalMonths

                    Case eSplitDateMode.Years
                        SplitMode_ = eSplitDateMode.Years
                        SplitModeValue = TotalYears
                End Select

            Else
                Segments = 1
            End If

            If Segments > SplitModeValue Then Segments = Math.Max(SplitModeValue, 1)
            SplitModeValue = SplitModeValue / Segments

            ' create rows
            Dim Table As New DataTable(String.Format("SplitDate_{0}_{1}", SplitMode_.ToString, SplitModeValue))
            Table.Columns.Add("StartDate", GetType(String))
            Table.Columns.Add("EndDate", GetType(String))
            Dim start_ As DateTime = StartDate

            If SplitModeValue <= 0 Then Segments = 1
            For I As Integer = 1 To Segments
                Dim _IsLast As Boolean = (I >= Segments)
                Dim Add1Sec As Boolean = True
                Dim Row As DataRow = Table.NewRow()
                Row("StartDate") = start_

                If Not _IsLast Then
                    Select Case SplitMode_
                        Case eSplitDateMode.Years
                            start_ = New DateTime(start_.Year + SplitModeValue, 1, 1)

                        Case eSplitDateMode.Months
                            start_ = start_.Date.AddMonths(SplitModeValue).AddDays(1 - start_.Day)

                        Case eSplitDateMode.Weeks
                            start_ = start_.Date.AddDays((7 * SplitModeValue) - start_.DayOfWeek)

                        Case eSplitDateMode.Days
                            start_ = start_.Date.AddDays(SplitModeValue)

                        Case eSplitDateMode.Hours
                            start_ = start_.AddMinutes(((SplitModeValue * 60) - start_.TimeOfDay.Minutes)).AddSeconds(0 - start_.TimeOfDay.Seconds)

                        Case eSplitDateMode.Minutes
                            start_ = start_.AddSeconds(((SplitModeValue * 60) - start_.TimeOfDay.Seconds))

                        Case eSplitDateMode.Seconds
                            start_ = start_.AddSeconds(SplitModeValue)

                        Case Else
                            start_ = EndDate
                    End Select

                Else
                    start_ = EndDate
                    Add1Sec = ((CDate(Row("StartDate")) <> start_) AndAlso (Not ShiftDate) AndAlso EndDate.TimeOfDay.Seconds <= 0)
                End If

                Row("EndDate") = start_.AddSeconds(If(Add1Sec = True, -1, 0))
                Table.Rows.Add(Row)
            Next

            Return Table
        Catch ex As Exception
            Throw New Exception(String.Format("Error in ProtedCodeUtils.SplitDate: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Divide una fecha dada en N segmentos
    ''' </summary>
    ''' <param name="StartDate">Fecha de inicio</param>
    ''' <param name="EndDate">Fecha de fin</param>
    ''' <param name="Segments">Número de segmentos en que se desea dividir la fecha</param>
    ''' <returns>Devuelve un DataTable con las columnas StartDate y EndDate que son fechas seguidas.
    ''' El modo de separación se calcula automaticamente.
    ''' </returns>
    Public Shared Function SplitDate(StartDate As DateTime, EndDate As DateTime, Segments As Integer) As DataTable
        Return SplitDate(StartDate, EndDate, Segments, eSplitDateMode.Auto)
    End Function


    ''' <summary>
    ''' Devuelve las iníciales de un nombre
    ''' </summary>
    ''' <param name="FullName">Cadena de texto que posee el nombre completo</param>
    ''' <param name="NumChars"> Numero de caracteres de iníciales que deben devolver 
    ''' ( 0 = Se devuelve el numero de caracteres de iníciales necesarios para que no tenga repeticiones)
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNameInitials(FullName As String, NumChars As Integer) As String
        Try
            Dim Names() As String = If(String.IsNullOrWhiteSpace(FullName), String.Empty, FullName).Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
            Dim Initials(Names.Length - 1) As String

            '// Se quitan los caracteres que no aceptar la DB (Acentos, simbolos, etc).
            Dim TotalInitialsLenght As Integer = 0
            Dim nn As Integer

            For nn = 0 To Names.Length - 1
                Names(nn) = RemoveSpecialCharacters(Names(nn))
                TotalInitialsLenght += Names(nn).Length
                Initials(nn) = String.Empty
            Next

            '// Se valida que el numero de caracteres sea suficiente para devolver las iníciales
            If NumChars <= 0 Then
                TotalInitialsLenght = Math.Min(Names.Length, TotalInitialsLenght)
            ElseIf NumChars < TotalInitialsLenght Then
                TotalInitialsLenght = NumChars
            End If

            Dim sb As StringBuilder
            Dim i As Integer
            Dim InitialsString As String = String.Empty
            Dim Letra As Integer = 0

            If Names.Length > 0 Then
                Do
                    If Not String.IsNullOrWhiteSpace(Names(Letra)) AndAlso Initials(Letra).Length < Names(Letra).Length Then Initials(Letra) &= Names(Letra)(Initials(Letra).Length)
                    Letra += 1

                    If Letra >= Names.Length Then Letra = 0

                    sb = New StringBuilder
                    For i = 0 To Initials.Length - 1
                        sb.Append(Initials(i))
                    Next

                    InitialsString = sb.ToString
                Loop While InitialsString.Length < TotalInitialsLenght
            End If

            Return InitialsString.ToUpper
        Catch ex As Exception
            Throw New Exception(String.Format("Error in ProtedCodeUtils.GetNameInitials: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Devuelve las iníciales de un nombre 
    ''' </summary>
    ''' <param name="FullName">Cadena de texto que posee el nombre completo</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNameInitials(FullName As String) As String
        Return GetNameInitials(FullName, 0)
    End Function

    '''<summary>
    ''' Abre el formulario con el archivo de ayuda del control 
    ''' </summary>
    ''' <param name="xcontrol"></param>
    ''' <remarks></remarks>
    Public Shared Sub ayudaF1_(ByVal xcontrol As Control)
        Dim Form As New Forms.AyudaF1([GLOBAL].CONFIG.PATH_STRING, xcontrol)
        Form.ShowDialog()
        Form.Dispose()
    End Sub
    '''<summary>
    ''' Abre el formulario con el archivo de ayuda del control 
    ''' </summary>
    ''' <param name="xcontrol">Control en el cual está la ayuda</param>
    ''' <param name="xuser">Usuario logeado</param>
    ''' <remarks></remarks>
    Public Shared Sub ayudaF1_(ByVal xcontrol As Control, ByVal xuser As Classes.CLS_USUARIO)
        ayudaF1_(xcontrol, xuser, String.Empty)
    End Sub


    '''<summary>
    ''' Abre el formulario con el archivo de ayuda del control 
    ''' </summary>
    ''' <param name="xcontrol">Control en el cual está la ayuda</param>
    ''' <param name="xuser">Usuario logeado</param>
    ''' <param name="xindex">Campo índice de la ayuda</param>
    ''' <remarks></remarks>
    Public Shared Sub ayudaF1_(ByVal xcontrol As Control, ByVal xuser As Classes.CLS_USUARIO, ByVal xindex As String)
        Dim Form As New Forms.AyudaF1([GLOBAL].CONFIG.PATH_STRING, xcontrol, xindex, xuser)
        Form.ShowDialog()
        Form.Dispose()
    End Sub

    Public Shared Sub ayudaF1_(ByVal xcontrol As Control, ByVal cmsg As String)
        Dim Form As New Forms.AyudaF1(xcontrol, cmsg)
        Form.ShowDialog()
        Form.Dispose()
    End Sub


    Public Shared Sub Nota_(ByVal xcontrol As Control)
        Dim Form As New Forms.Nota(xcontrol)
        Form.ShowDialog()
        Form.Dispose()
    End Sub

    Public Shared Sub Nota_(ByVal xcontrol As Control, ByVal xuser As Classes.CLS_USUARIO)
        Nota_(xcontrol, xuser, String.Empty)
    End Sub

    Public Shared Sub Nota_(ByVal xcontrol As Control, ByVal xuser As Classes.CLS_USUARIO, ByVal xindex As String)
        Dim Form As New Forms.Nota(xcontrol, xuser, xindex)
        Form.ShowDialog()
        Form.Dispose()
    End Sub


    Public Shared Sub Nota_(ByVal xcontrol As Control, ByVal cmsg As String)
        Dim Form As New Forms.Nota(xcontrol, cmsg)
        Form.ShowDialog()
        Form.Dispose()
    End Sub

    ''' <summary>
    ''' Abre el formulario con la tabla de ayuda para los textbox 
    ''' </summary>
    ''' <param name="dt">DataTable con la información que se va a mostrar</param>
    ''' <param name="Filtro">Valor a buscar en el formulario</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ayudaF4_(ByVal dt As DataTable, ByVal Filtro As String, ByVal Titulo As String, _
                                         ByVal Campo1 As String, ByVal Titulo1 As String, _
                                         Optional ByVal Campo2 As String = "", Optional ByVal Titulo2 As String = "", _
                                         Optional ByVal Campo3 As String = "", Optional ByVal Titulo3 As String = "") As DataRow
        Dim form_ As Forms.ayuda

        Try
            Dim xrows As DataRow = Nothing

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    form_ = New Forms.ayuda
                    form_.DataSource = dt
                    form_.Filtro = Filtro
                    form_.Caption = Titulo
                    form_.Campo1 = Campo1
                    form_.Campo2 = Campo2
                    form_.Campo3 = Campo3
                    form_.Titulo1 = Titulo1
                    form_.Titulo2 = Titulo2
                    form_.Titulo3 = Titulo3
                    form_.ShowDialog()

                    xrows = form_.SelectedRow
                    form_.Dispose()
                Else
                    MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            Return xrows
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Abre el formulario con la tabla de ayuda para los textbox 
    ''' </summary>
    ''' <param name="Descripcion">Descripcion de la forma de ayuda</param>
    ''' <param name="TablaAyuda">DataTable con la información que se va a mostrar</param>
    ''' <param name="PalabraFiltro">Valor a buscar en el formulario</param>
    ''' <param name="Columna1">Campo que se va a mostrar en la columna 1 del grid de la ayuda</param>
    ''' <param name="TituloColumna1">Descripcion de la ColumnaId1 del grid de la ayuda</param>
    ''' <param name="Columna2">Campo que se va a mostrar en la columna 2 del grid de la ayuda</param>
    ''' <param name="TituloColumna2">Descripcion de la ColumnaId2 del grid de la ayuda</param>
    ''' <param name="Columna3">Campo que se va a mostrar en la columna 3 del grid de la ayuda</param>
    ''' <param name="TituloColumna3">Descripcion de la ColumnaId3 del grid de la ayuda</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ayuda_F4(ByVal Descripcion As String, ByVal TablaAyuda As DataTable, ByVal PalabraFiltro As String, ByVal Columna1 As String, ByVal TituloColumna1 As String, Optional ByVal Columna2 As String = "", Optional ByVal TituloColumna2 As String = "", Optional ByVal Columna3 As String = "", Optional ByVal TituloColumna3 As String = "") As DataRow
        Dim AyudaF4 As Forms.AyudaF4
        Try

            Dim xrows As DataRow = Nothing

            If Not TablaAyuda Is Nothing Then
                If TablaAyuda.Rows.Count > 0 Then
                    AyudaF4 = New Forms.AyudaF4(TablaAyuda, PalabraFiltro, Columna1, TituloColumna1, Columna2, TituloColumna2, Columna3, TituloColumna3)
                    AyudaF4.Text = Descripcion
                    AyudaF4.ShowDialog()

                    xrows = AyudaF4.RowSelected
                    AyudaF4.Dispose()
                Else
                    MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            Return xrows
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Abre el formulario con la tabla de ayuda para los textbox 
    ''' </summary>
    ''' <param name="dt">DataTable con la información que se va a mostrar</param>
    ''' <param name="Filtro">Valor a buscar en el formulario</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ayudaF4x_(ByVal dt As DataTable, ByVal Filtro As String, ByVal Titulo As String, _
                                         ByVal Campo1 As String, ByVal Titulo1 As String, _
                                         Optional ByVal Campo2 As String = "", Optional ByVal Titulo2 As String = "", _
                                         Optional ByVal Campo3 As String = "", Optional ByVal Titulo3 As String = "", _
                                         Optional ByVal Campo4 As String = "", Optional ByVal Titulo4 As String = "") As DataRow

        Dim xdt As DataTable
        Dim xrow As DataRow
        Dim xrows As DataRow = Nothing
        Dim form_ As Forms.ayudaF4x
        xrow = Nothing

        Try

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    xdt = dt.Clone
                    For Each cl As DataColumn In xdt.Columns
                        If Not cl.DataType.Equals(Type.GetType("System.String")) Then
                            cl.DataType = Type.GetType("System.String")
                        End If
                    Next
                    For Each row2 As DataRow In dt.Rows
                        xrow = row2
                        xdt.ImportRow(row2)
                    Next

                    form_ = New Forms.ayudaF4x

                    form_.DataSource = xdt
                    form_.Filtro = Filtro
                    form_.Caption = Titulo
                    form_.Campo1 = Campo1
                    form_.Campo2 = Campo2
                    form_.Campo3 = Campo3
                    form_.Campo4 = Campo4
                    form_.Titulo1 = Titulo1
                    form_.Titulo2 = Titulo2
                    form_.Titulo3 = Titulo3
                    form_.Titulo4 = Titulo4
                    form_.ShowDialog()


                    xrow = form_.SelectedRow
                    form_.Dispose()
                Else
                    MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If


            xrows = xrow
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
        Return xrows

    End Function

    ''' <summary>
    ''' Abre el formulario con la tabla ayudaF4x para la lista de selección  
    ''' </summary>
    ''' <param name="dt">DataTable con la información que se va a mostrar</param>
    ''' <param name="Filtro">Valor a buscar en el formulario</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ayudaF4x__CxC(ByVal dt As DataTable, ByVal Filtro As String, ByVal Titulo As String, _
                                     ByVal btnFactura As Boolean, _
                                     ByVal Campo1 As String, ByVal Titulo1 As String, _
                                     Optional ByVal Campo2 As String = "", Optional ByVal Titulo2 As String = "", _
                                     Optional ByVal Campo3 As String = "", Optional ByVal Titulo3 As String = "", _
                                     Optional ByVal Campo4 As String = "", Optional ByVal Titulo4 As String = "", _
                                     Optional ByVal Campo5 As String = "", Optional ByVal Titulo5 As String = "", _
                                     Optional ByVal Campo6 As String = "", Optional ByVal Titulo6 As String = "") As DataRow

        Dim xdt As DataTable
        Dim xrow As DataRow
        Dim xrows As DataRow = Nothing
        Dim form_ As Forms.ayudaF4x__CxC
        xrow = Nothing

        Try

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    xdt = dt.Clone
                    For Each cl As DataColumn In xdt.Columns
                        If Not cl.DataType.Equals(Type.GetType("System.String")) Then
                            cl.DataType = Type.GetType("System.String")
                        End If
                    Next
                    For Each row2 As DataRow In dt.Rows
                        xrow = row2
                        xdt.ImportRow(row2)
                    Next

                    form_ = New Forms.ayudaF4x__CxC

                    form_.DataSource = xdt
                    form_.Filtro = Filtro
                    form_.Caption = Titulo
                    form_.Campo1 = Campo1
                    form_.Campo2 = Campo2
                    form_.Campo3 = Campo3
                    form_.Campo4 = Campo4
                    form_.Campo5 = Campo5
                    form_.Campo6 = Campo6
                    form_.Titulo1 = Titulo1
                    form_.Titulo2 = Titulo2
                    form_.Titulo3 = Titulo3
                    form_.Titulo4 = Titulo4
                    form_.Titulo5 = Titulo5
                    form_.Titulo6 = Titulo6
                    form_.btnFactura = btnFactura
                    form_.ShowDialog()


                    xrow = form_.SelectedRow
                    form_.Dispose()
                Else
                    MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If


            xrows = xrow
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
        Return xrows

    End Function


    ''' <summary>
    ''' Abre el formulario con la tabla de ayuda para la relacion de facturas, pagos, y moneda
    ''' de una cuenta contable  en un rango de fechas específico 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function frmPagosAfacturas(ByVal CveCtaContable As String, Referencia As String, ByVal Saldo As String, FhaCorte As Date, ByVal lEsconderVentanaVacia As Boolean) As Boolean
        Try
            Dim form_ As New Forms.frmPagosAfactura

            form_.CveCtaContable = CveCtaContable
            form_.Referencia = Referencia
            form_.Saldo = Saldo
            form_.FhaCorte = FhaCorte
            form_.lEsconderVentanaVacia = lEsconderVentanaVacia

            form_.ShowDialog()
            form_.Dispose()
            frmPagosAfacturas = True
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Abre la tabla de ayuda múltiple de valores y devuelve un arreglo con los valores seleccionados
    ''' </summary>
    ''' <param name="dt">Datatable que será mostrado en la pantalla</param>
    ''' <param name="Display">Columna que se mostrará en el texto del botón después de la selección</param>
    ''' <param name="Value">Columna que se guardará en el arreglo de datos</param>
    ''' <returns>Devuelve un arreglo de datos</returns>
    ''' <remarks></remarks>
    Public Shared Function ayudaMultiple_(ByVal dt As DataTable, ByVal Display As String, ByVal Value As String) As Array
        Try
            Dim ayudaM As New Forms.ayudaMultiple

            ayudaM.DataSource = dt
            ayudaM.Display = Display
            ayudaM.Valor = Value
            ayudaM.ShowDialog()

            ayudaMultiple_ = ayudaM.Valores
            ayudaM.Dispose()
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Abre la tabla de ayuda múltiple y devuelve un arreglo con los valores seleccionados 
    ''' </summary>
    ''' <param name="dt">DataTable con la información que se va a mostrar</param>
    ''' <param name="Filtro">Valor a buscar en el formulario</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ayudaMultiplex_(ByVal dt As DataTable, ByVal Filtro As String, ByVal Titulo As String, _
                                         ByVal Campo1 As String, ByVal Titulo1 As String, _
                                         Optional ByVal Campo2 As String = "", Optional ByVal Titulo2 As String = "", _
                                         Optional ByVal Campo3 As String = "", Optional ByVal Titulo3 As String = "", _
                                         Optional ByVal Campo4 As String = "", Optional ByVal Titulo4 As String = "") As String
        Dim ayudaM As Forms.ayudaMultiplex = Nothing
        ayudaMultiplex_ = String.Empty

        Try
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    ayudaM = New Forms.ayudaMultiplex
                    ayudaM.DataSource = dt
                    ayudaM.Seleccion = Filtro
                    ayudaM.Caption = Titulo
                    ayudaM.Campo1 = Campo1
                    ayudaM.Campo2 = Campo2
                    ayudaM.Campo3 = Campo3
                    ayudaM.Campo4 = Campo4
                    ayudaM.Titulo1 = Titulo1
                    ayudaM.Titulo2 = Titulo2
                    ayudaM.Titulo3 = Titulo3
                    ayudaM.Titulo4 = Titulo4
                    ayudaM.TopMost = True
                    ayudaM.ShowDialog()
                Else
                    MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            If ayudaM IsNot Nothing Then
                ayudaMultiplex_ = ayudaM.Seleccion.Trim
                ayudaM.Dispose()
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
    End Function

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

    ''' <summary>
    ''' Crea un datatable a partir de un query 
    ''' </summary>
    ''' <param name="Query">Texto SQL</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function llenaTabla_(ByVal Query As String, ByVal ConnString As String) As DataTable
        Dim frm As Forms.frmLlenaTabla
        Try
            frm = New Forms.frmLlenaTabla(Query, ConnString)
            frm.ShowDialog()
            llenaTabla_ = frm.Tabla
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.TargetSite.Name & vbTab & ex.Message, "Noooooo!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    Public Shared Sub Shortcuts_(ByVal keys() As String, ByVal desc() As String)
        Dim frm As Forms.Teclas = Nothing
        Try
            frm = New Forms.Teclas(keys, desc)
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            frm.Dispose()
        End Try
    End Sub

    Public Shared Sub Mensajes_(ByVal USUARIO As Classes.CLS_USUARIO)
        Dim frm As Forms.Mensajes = Nothing
        Try
            frm = New Forms.Mensajes(USUARIO)
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            frm.Dispose()
        End Try
    End Sub

    Public Shared Function CheckNewMessage_(ByVal nUsrId As String) As Integer
        Dim sQry As String = String.Format("SELECT COUNT([nUsrId]) AS TotalMessages FROM [TBL_MENSAJE_SISTEMA] WHERE [nUsrId]={0}", nUsrId)
        CheckNewMessage_ = DataAccess.SqlHelper.ExecuteScalar(sQry, [GLOBAL].CONFIG.PassConnectionString)
    End Function

    Public Shared Function CheckNewBanderas_(ByVal nUsrId As String) As DataTable
        Dim sQry As String = "{0}:{1}:{2}"
        Dim sTime As String = String.Format(sQry, Format(Date.Now.TimeOfDay.Hours, "00"), Format(Date.Now.TimeOfDay.Minutes, "00"), Format(Date.Now.TimeOfDay.Seconds, "00"))
        Dim sQryA As String = String.Format("SELECT [nUsrId],[Fecha],[Hora],[Mensaje],[tipo],[Equipo],[Usr_SO] FROM [TBL_MENSAJE_SISTEMA] WHERE [nUsrId]={0} AND [Fecha]='{1}' AND [Hora]<='{2}'", nUsrId, Format(Date.Now, "dd/MM/yyyy"), sTime)

        Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(sQryA, [GLOBAL].CONFIG.PassConnectionString)
        CheckNewBanderas_ = dt
    End Function

    Public Shared Function Calculadora_(ByVal sender As Object) As Integer
        Dim f As Forms.Calculadora = Nothing
        Try
            f = New Forms.Calculadora
            f.Calcula_(sender)

            Calculadora_ = 0
        Catch ex As Exception
            Calculadora_ = -1
        Finally
            f.Dispose()
        End Try
    End Function

    Public Shared Sub Calculadora_()
        Dim frm As Forms.Calculadora = Nothing
        Try
            frm = New Forms.Calculadora
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            frm.Dispose()
        End Try
    End Sub

    Public Shared Function Calendario_(ByVal sender As Object) As Integer
        Dim f As Forms.Calendario = Nothing
        Try
            f = New Forms.Calendario
            f.Fecha_(sender)

            Calendario_ = 0
        Catch ex As Exception
            Calendario_ = -1
        Finally
            f.Dispose()
        End Try
    End Function

    Public Shared Sub Calendario_()
        Dim frm As Forms.Calendario = Nothing
        Try
            frm = New Forms.Calendario
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            frm.Dispose()
        End Try
    End Sub

    Public Shared Sub Agenda_()
        Dim frm As Forms.Agenda = Nothing
        Try
            frm = New Forms.Agenda
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            frm.Dispose()
        End Try
    End Sub

    Public Shared Function ChPass_(ByRef xUsr As Classes.CLS_USUARIO) As Boolean
        Dim frm As New Forms.ChPass(xUsr)
        Try
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            frm.Dispose()
        End Try
    End Function

    Public Shared Function ChPass_(ByRef xUsr As Classes.CLS_USUARIO, ByVal formPermisivos As Object) As Boolean
        Dim frm As New Forms.ChPass(xUsr, formPermisivos)
        Try
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            frm.Dispose()
        End Try
    End Function

    Public Shared Sub Teclas_(ByVal Sender As Object, ByVal e As KeyEventArgs, Optional ByVal USUARIO As Classes.CLS_USUARIO = Nothing)
        Try
            '// calculadora 
            If e.KeyCode = Keys.S And e.Alt Then
                Calculadora_(Sender)
            ElseIf e.KeyCode = Keys.D And e.Alt Then
                '// agenda 
                Agenda_()
            ElseIf e.KeyCode = Keys.C And e.Alt Then
                '// calendario 
                Calendario_(Sender)
            ElseIf e.KeyCode = Keys.M And e.Alt Then
                '// mensajeria interna 
                If Not USUARIO Is Nothing Then
                    Mensajes_(USUARIO)
                End If
            ElseIf e.KeyCode = Keys.L And e.Alt Then
                '// cambiar contraseña 
                If Not USUARIO Is Nothing Then
                    ChPass_(USUARIO)
                End If
            ElseIf e.KeyCode = Keys.P And e.Alt Then
                '// popups 
                Dim p As New Forms.Preguntas
                p.userInitials = USUARIO.Iniciales
                p.userName = USUARIO.Nombre
                p.userLevel = USUARIO.Nivel
                p.ShowDialog()
            End If


        Catch
        End Try
    End Sub

    Public Shared Function Teclas1_(ByVal Sender As Object, ByVal e As KeyEventArgs, Optional ByVal USUARIO As Classes.CLS_USUARIO = Nothing) As Integer
        Dim mns As Integer = 0
        Try
            '// calculadora 
            If e.KeyCode = Keys.S And e.Alt Then
                Calculadora_(Sender)
            ElseIf e.KeyCode = Keys.D And e.Alt Then
                '// agenda 
                Agenda_()
            ElseIf e.KeyCode = Keys.C And e.Alt Then
                '// calendario 
                Calendario_(Sender)
            ElseIf e.KeyCode = Keys.M And e.Alt Then
                '// mensajeria interna 
                If Not USUARIO Is Nothing Then
                    Mensajes_(USUARIO)
                    mns = 1
                End If
            ElseIf e.KeyCode = Keys.L And e.Alt Then
                '// cambiar contraseña 
                If Not USUARIO Is Nothing Then
                    ChPass_(USUARIO)
                End If
            ElseIf e.KeyCode = Keys.P And e.Alt Then
                '// popups 
                Dim p As New Forms.Preguntas
                p.userInitials = USUARIO.Iniciales
                p.userName = USUARIO.Nombre
                p.userLevel = USUARIO.Nivel
                p.ShowDialog()
            End If

        Catch
        End Try

        Teclas1_ = mns
    End Function

    '''<summary>
    ''' Exporta los datos del datagrid a un archivo de excel
    ''' </summary>
    ''' <param name="Datos">Datagrid con la información</param>
    ''' <remarks></remarks>
    Public Shared Sub ExportaDataGrid2Excel(ByVal Datos As DataGrid)
        Dim Excel
        Dim x, y As Integer
        Dim Columnas(299), MapName(299) As String
        Dim Estilo As DataGridTableStyle
        Dim cll As DataGridColumnStyle

        Try

            If Datos.DataSource Is Nothing Then
                MessageBox.Show("No hay datos por exportar.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            x = 1

            y = 0
            Dim NumColumnas As Integer = 0
            If Datos.TableStyles(0) IsNot Nothing Then
                Estilo = Datos.TableStyles(0)

                For Each cll In Estilo.GridColumnStyles
                    Columnas(NumColumnas) = cll.HeaderText
                    MapName(NumColumnas) = cll.MappingName
                    NumColumnas += 1
                Next

            End If


            Try
                Excel = CreateObject("Excel.Application")
            Catch
                MessageBox.Show("No se pudo iniciar Excel", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            With Excel
                .SheetsInNewWorkbook = 1
                .Workbooks.Add()
                .Worksheets(1).Select()
                MessageBox.Show("Se iniciará Excel, exportándose los datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Information)

                For y = 0 To NumColumnas - 1
                    .Cells(x, y + 1).Formula = Columnas(y)
                Next
                x += 1
                For Each ds As DataRow In DirectCast(Datos.DataSource, DataTable).Rows
                    For y = 0 To NumColumnas - 1
                        Try
                            .Cells(x, y + 1).Formula = ds(MapName(y))
                        Catch
                        End Try
                    Next
                    x += 1
                Next
                Excel.Visible = True

            End With
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Error: " & ex.Message)
        Finally
            If Not Excel Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(Excel) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Excel)
            End If
        End Try
    End Sub

    Public Shared Function SendMail(ByVal subject As String, ByVal target As String, ByVal body As String) As Integer
        Try
            Dim sql As String
            Dim formatedBody, strSQL As String

            sql = "Data Source=<server>;Initial Catalog=<database>;User ID=<user>;Password=<password>"
            formatedBody = sqlEscape(body)

            strSQL = "INSERT INTO [TBL_SAC_MAILS] ([Subject],[Target],[Body]) VALUES(" + Chr(39) + sqlEscape(subject) + Chr(39) + ","
            strSQL = strSQL + Chr(39) + sqlEscape(target) + Chr(39)
            strSQL = strSQL + "," + Chr(39) + formatedBody + Chr(39) + ")"
            SendMail = DataAccess.SqlHelper.ExecuteNonQuery(strSQL, sql)

        Catch ex As Exception
            MessageBox.Show("Error al enviar el E-Mail: " + ex.Message)
            SendMail = -1

        End Try
    End Function

    Public Shared Function sqlEscape(ByVal s As String) As String
        Dim str As String = String.Empty
        Dim i As Int32 = 0
        If Not String.IsNullOrEmpty(s) Then
            str = s
            Do
                i = str.IndexOf("'", i)
                If i < 0 Then
                    Exit Do
                Else
                    str = str.Insert(i, "'")
                    i += 2
                End If
            Loop
        End If
        Return str
    End Function

    'Encierra entre corchetes los caracteres especiales del LIKE de un filtro de DataTable.
    Friend Shared Function EscaparLike(ByVal texto As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In texto
            If c = "*"c Or c = "%"c Or c = "["c Or c = "]"c Then
                sb.Append("[").Append(c).Append("]")
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString
    End Function

#Region " Manejadores y Clases "

    ''' <summary>
    ''' Valores que determinan la forma en que se hará la división de una columna.
    ''' Primero se dividirá a partir del valor de "Segments" (cuyo valor mínimo debe ser 2) y a partir de ahí
    ''' usará el valor que se haya especificado en este parámetro
    ''' </summary>
    Public Enum eSplitDateMode
        ''' <summary>
        ''' No se usará modo de separación 
        ''' (NOTA: Ya que la separación está supeditada al número de segmentos, en modo 'None' no se podrá separar 
        ''' y Segments no podrá ser mayor a 1)
        ''' </summary>
        None
        ''' <summary>
        ''' Calcula automáticamente el intervalo de separación de la clase que sea divisible por más valores
        ''' </summary>
        Auto
        ''' <summary>
        ''' Se separará en .5 seg, 1 seg, 1.5 seg, 2 seg, etc.
        ''' </summary>
        Seconds
        ''' <summary>
        ''' Se separará a .5 min, 1 min, 1.5 min, 2 min, etc.
        ''' </summary>
        Minutes
        ''' <summary>
        ''' Se separará en .5 hrs, 1 hrs, 1.5 hrs, 2 hrs, etc.
        ''' </summary>
        Hours
        ''' <summary>
        ''' Se separará en .5 días, 1 días, 1.5 días, 2 días, etc.
        ''' </summary>
        Days
        ''' <summary>
        ''' Se separará en .5 semanas, 1 semanas, 1.5 semanas, 2 semanas, etc.
        ''' </summary>
        Weeks
        ''' <summary>
        ''' Se separará en .5 meses, 1 meses, 1.5 meses, 2 meses, etc.
        ''' </summary>
        Months
        ''' <summary>
        ''' Se separará en .5 años, 1 años, 1.5 años, 2 años, etc.
        ''' </summary>
        Years
    End Enum

    ''' <summary>
    ''' Método de recorte de cadena
    ''' </summary>
    Public Enum eStringLimitMethod
        ''' <summary>
        ''' Recorta desde el final
        ''' </summary>
        CutAtEnd
        ''' <summary>
        ''' Recorta desde el inicio
        ''' </summary>
        CutAtStart
        ''' <summary>
        ''' Recorta la mitad inicial y la mitad final
        ''' </summary>
        CutInHalf
    End Enum


#End Region

End Class
