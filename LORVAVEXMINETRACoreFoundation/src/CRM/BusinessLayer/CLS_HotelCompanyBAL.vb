Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.DataLayer
Imports System.Text

Namespace CRM.BusinessLayer

    ''' <summary>
    ''' Turns a CLS_HotelCompanyInfo into the two text frames that CLS_HotelBAL.ReplicateCompany
    ''' sends, TabEst first and TabCia second. It also passes a hotel's company lookup through to
    ''' the data layer. Both builders share the private CRC helper and keep no state between calls.
    ''' </summary>
    Public Class CLS_HotelCompanyBAL

        ''' <summary>
        ''' Builds the TabEst frame: "0", a ten-digit CRC of the body, the body, then Chr(20). The
        ''' body is a "0|TabEst~" header followed by fields, each written as descriptor, Chr(17),
        ''' value, Chr(17), and closed by its own Chr(20).
        ''' </summary>
        Public Shared Function GetTabEstChain(Company As CLS_HotelCompanyInfo) As String
            ' This stays Nothing only on paths that throw, because the Catch always rethrows.
            ' Callers therefore receive either a complete frame or an exception.
            Dim TabEstChain As String = Nothing
            Dim SbTabEst As StringBuilder
            Dim ErrorMessage As String
            Try
                SbTabEst = New StringBuilder
                ' A Nothing Company fails on the first member access inside this block and
                ' surfaces as the prefixed exception from the Catch.
                With Company
                    SbTabEst.Append(String.Format("0|{0}~", "TabEst", .CveCia))
                    ' Descriptor text is appended as-is and is never formatted. Values are not cut
                    ' to any width here.
                    SbTabEst.Append(String.Format("{1}{0}{2}{0}", Chr(17), "210{0}30000{0}\NomCia{0}C{0}50{0}\Nombre{0}Nom{0}0", .NomCia))
                    SbTabEst.Append(String.Format("{1}{0}{2}{0}", Chr(17), "210{0}3001{0}\TypTab{0}C{0}1{0}\Tipo{0}~Tip{0}0", .TypTab))
                    SbTabEst.Append(String.Format("{1}{0}{2}{0}", Chr(17), "210{0}3002{0}\OriEmp{0}C{0}1{0}\OriEmp{0}OriEmp{0}0", .OriEmp))
                    ' Otro19 and Otro20 are written only when non-empty, so the body holds three
                    ' to five fields.
                    If Not String.IsNullOrEmpty(.Otro19) Then
                        ' The 3003 and 3004 entries reuse the exact OriEmp descriptor text of the
                        ' 3002 entry and differ from it only in their numeric code.
                        SbTabEst.Append(String.Format("{1}{0}{2}{0}", Chr(17), "210{0}3003{0}\OriEmp{0}C{0}1{0}\OriEmp{0}OriEmp{0}0", .Otro19))
                    End If
                    If Not String.IsNullOrEmpty(.Otro20) Then
                        SbTabEst.Append(String.Format("{1}{0}{2}{0}", Chr(17), "210{0}3004{0}\OriEmp{0}C{0}1{0}\OriEmp{0}OriEmp{0}0", .Otro20))
                    End If
                    ' The finished frame ends in two Chr(20): this body terminator and the frame's
                    ' own. For a body "X" plus Chr(20), the result is "0", the ten digits, "X",
                    ' Chr(20), Chr(20).
                    SbTabEst.Append(Chr(20))
                    ' The CRC covers the header and all fields. The body's closing Chr(20) is
                    ' stripped inside CRC, so it does not count toward the sum.
                    TabEstChain = String.Format("0{1}{2}{0}", Chr(20), CRC(SbTabEst.ToString), SbTabEst.ToString)
                End With
            Catch ex As Exception
                ' Both builders use this same prefix, so the message alone does not say which
                ' table failed. The original exception is not attached.
                ErrorMessage = String.Format("Obtener_Cadena_De_Tabla: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
            Return TabEstChain
        End Function

        ''' <summary>
        ''' Uses the same frame layout as GetTabEstChain, with a "0|TabCia~" header and a fixed set
        ''' of 30 fields. Every field is written, even when its value is empty.
        ''' </summary>
        Public Shared Function GetTabCiaChain(Company As CLS_HotelCompanyInfo) As String
            Dim TabCiaChain As String = Nothing
            Dim SbTabCia As StringBuilder
            Dim ErrorMessage As String
            Try
                SbTabCia = New StringBuilder
                With Company
                    SbTabCia.Append(String.Format("0|{0}~", "TabCia", .CveCia))
                    ' This descriptor contains "ñ" and "í". The CRC sums their ANSI codes, but
                    ' AvoidInvalidCharacters later sends the "ñ" as "{". For this field, the
                    ' checksum and the transmitted characters therefore differ.
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}200000{0}NomCia{0}C{0}15{0}\Compañía{0}Compañía{0}0", .NomCia))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20001{0}TypTab{0}C{0}1{0}Tipo{0}~Tip{0}0", .TypTab))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20003{0}Ciudad{0}C{0}15{0}\Ciudad{0}~Cd{0}0", .Ciudad))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20004{0}CodPos{0}C{0}7{0}C.P.{0}C.P.{0}0", .CodPos))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20005{0}Coloni{0}C{0}15{0}Colonia{0}Colonia{0}0", .Coloni))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20006{0}Direcc{0}C{0}30{0}\Calle y Número{0}{0}0", .Direcc))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20007{0}Email{0}C{0}30{0}\Email{0}Mail{0}0", .Email))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20008{0}Estado{0}C{0}15{0}Estado{0}\Estado{0}0", .Estado))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20009{0}Fax{0}C{0}15{0}Telefono-Fax{0}~Fax{0}0", .Fax))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20010{0}Pais{0}C{0}15{0}País{0}{1}{0}0", .Pais))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20011{0}RazonS{0}C{0}30{0}\Razón Social{0}Rs{0}0", .RazonS))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20012{0}RFC{0}C{0}15{0}RFC{0}RFC{0}0", .RFC))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20013{0}Telefo{0}C{0}15{0}\Telefono(s){0}~Tel{0}0", .Telefo))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20100{0}FolCed{0}C{0}10{0}\Folio SEP{0}\SEP{0}0", .FolCed))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20200{0}Conta1{0}C{0}40{0}Contacto 1{0}\Contacto 1{0}0", .Conta1))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20201{0}Conta2{0}C{0}40{0}Contacto 2{0}\Contacto 2{0}0", .Conta2))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20202{0}Conta3{0}C{0}40{0}Contacto 3{0}\Contacto 3{0}0", .Conta3))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20300{0}PuesC1{0}C{0}20{0}Puesto Contacto 1{0}\Puesto{0}0", .PuesC1))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20301{0}PuesC2{0}C{0}20{0}Puesto Contacto 2{0}\Puesto{0}0", .PuesC2))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20302{0}PuesC3{0}C{0}20{0}Puesto Contacto 3{0}\Puesto{0}0", .PuesC3))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20400{0}Email1{0}C{0}30{0}Email Contacto 1 {0}\Email{0}0", .Email1))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20401{0}Email2{0}C{0}30{0}Email Contacto 2 {0}\Email{0}0", .Email2))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20402{0}Email3{0}C{0}30{0}Email Contacto 3 {0}\Email{0}0", .Email3))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20500{0}ExtC1{0}C{0}5{0}Ext Contacto 1{0}\Ext{0}0", .ExtC1))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20501{0}ExtC2{0}C{0}5{0}Ext Contacto 2{0}\Ext{0}0", .ExtC2))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20502{0}ExtC3{0}C{0}5{0}Ext Contacto 3{0}\Ext{0}0", .ExtC3))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20503{0}TelC1{0}C{0}13{0}Telefono Contacto 1{0}Tel{0}0", .TelC1))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20404{0}TelC2{0}C{0}13{0}Telefono Contacto 2{0}Tel{0}0", .TelC2))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20405{0}TelC3{0}C{0}13{0}Telefono Contacto 3{0}Tel{0}0", .TelC3))
                    SbTabCia.Append(String.Format("{1}{0}{2}{0}", Chr(17), "220{0}20406{0}CvSeme{0}C{0}10{0}Semestre Vigente{0}Semestre{0}0", .CvSeme))
                    SbTabCia.Append(Chr(20))
                    ' This follows the same layout as the TabEst frame: "0", the ten-digit CRC,
                    ' the body with its terminator, then one more Chr(20).
                    TabCiaChain = String.Format("0{1}{2}{0}", Chr(20), CRC(SbTabCia.ToString), SbTabCia.ToString)
                End With
            Catch ex As Exception
                ErrorMessage = String.Format("Obtener_Cadena_De_Tabla: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
            Return TabCiaChain
        End Function

        ''' <summary>
        ''' Sums the Asc codes (current ANSI code page) after every Chr(20) is removed and
        ''' surrounding spaces are trimmed, then left-pads the sum to ten digits. Example: "AB"
        ''' gives 65 + 66 = 131, returned as "0000000131".
        ''' </summary>
        Private Shared Function CRC(ByVal Text As String) As String
            ' Sum is an Integer, and Integer.MaxValue (2147483647) has ten digits, so the padded
            ' result in the Return is never cut short.
            Dim Sum As Integer, i As Integer
            ' Every Chr(20) is removed, not only the last one, so a Chr(20) inside a field value
            ' is also left out of the sum.
            Text = Replace(Text, Chr(20), String.Empty)
            ' Trim drops only leading and trailing spaces, so inner spaces still add 32 each. For
            ' the frames built here, the text starts with "0" and ends with Chr(17), so Trim
            ' removes nothing. An empty or all-space text skips the loop and gives "0000000000".
            For i = 1 To Len(Trim(Text))
                ' Asc maps each character through the current ANSI code page. Non-ASCII letters
                ' such as "ñ" can therefore add different amounts on machines set to different
                ' code pages.
                Sum = Sum + Asc(Mid(Trim(Text), i, 1))
            Next i
            Return Right("0000000000" & Sum, 10)
        End Function

        ''' <summary>
        ''' Unlike the frame builders, this call adds no error prefix, so any exception from the
        ''' data layer reaches the caller unchanged.
        ''' </summary>
        Public Shared Function GetLocalHotelCompanies(HotelId As Integer) As DataTable
            Return CLS_HotelCompanyDAL.GetLocalHotelCompanies(HotelId)
        End Function

    End Class
End Namespace
