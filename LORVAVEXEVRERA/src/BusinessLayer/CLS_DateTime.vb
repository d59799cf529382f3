' Helpers for dates: Spanish month names from a 1–12 month number, the short date pattern from the
' current culture or the user's registry settings, and parsing of a date string against fixed
' month-first and day-first formats. ParseExact depends on GetCurrentDateFormats to reformat its
' result.
Imports Microsoft.Win32

Namespace BusinessLayer
    Public Class CLS_DateTime

        ''' <summary>
        ''' Enum.GetNames orders names by value, so index 0 is Enero and index 11 is Diciembre.
        ''' </summary>
        Public Shared MonthArray As String() = [Enum].GetNames(GetType(eMonthNames))

        Public Shared Function GetMonthName_ESMX(ByVal MonthNumber As Integer) As String
            Dim result As String = Nothing
            Try
                ' Numbers outside 1–12, including 0, return Nothing.
                If (MonthNumber > 0 AndAlso MonthNumber < 13) Then
                    ' For example, MonthNumber 3 reads index 2, which is "Marzo".
                    result = MonthArray(MonthNumber - 1)
                End If
            Catch ex As Exception
                Dim eMsg = String.Format("Ex", ex.Message)
                Console.WriteLine(eMsg)
                Throw New Exception(eMsg)
            End Try
            Return result
        End Function


        'Function to get the full date format of the current thread culture eg. dd/MM/yyyy
        Public Shared Function GetCurrentDateFormats() As String
            Return System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        End Function
        ' Function to try parsing of all date formats 
        Public Shared Function ParseExact(ByVal DateString As String) As DateTime
            ' Formats are tried in order, so month-first wins when both fit; "13012024" fails
            ' MMddyyyy (month 13) and parses as 13 January 2024 through ddMMyyyy.
            Dim dateFormats As String() = {"MMddyyyy", "MM-dd-yyyy", "M-d-yyyy", "MM/dd/yyyy", "M/d/yyyy", "ddMMyyyy", "dd-MM-yyyy", "d-M-yyyy", "dd/MM/yyyy", "d/M/yyyy"}
            Dim d As DateTime
            Try
                d = DateTime.ParseExact(DateString, dateFormats, System.Globalization.CultureInfo.CurrentCulture, System.Globalization.DateTimeStyles.None)
                ' Writes the date in the culture's short pattern and reads it back with CDate,
                ' which also parses with the current culture.
                d = CDate(d.ToString(GetCurrentDateFormats))
                Return d
            Catch ex As Exception
                ' Any parse failure surfaces as a FormatException carrying the original message.
                Throw New FormatException(ex.Message)
            End Try
        End Function

        Public Shared Function GetCurrentDateFormatsCustom() As String
            Try
                Dim CurrentUser As RegistryKey = Registry.CurrentUser.OpenSubKey("Control Panel\International", False)
                Dim ShortForm As String = String.Empty
                If CurrentUser IsNot Nothing Then
                    ' When the value is missing, the default 0 comes back as "0".
                    ShortForm = CStr(CurrentUser.GetValue("sShortDate", 0))
                    CurrentUser.Close()
                End If
                Return ShortForm
            Catch ex As Exception
                ' Any registry error yields an empty string instead of throwing.
                Return String.Empty
            End Try

        End Function

        Public Enum eMonthNames
            Enero = 1
            Febrero = 2
            Marzo = 3
            Abril = 4
            Mayo = 5
            Junio = 6
            Julio = 7
            Agosto = 8
            Septiembre = 9
            Octubre = 10
            Noviembre = 11
            Diciembre = 12
        End Enum

    End Class
End Namespace
