' Validates RFC identifiers and file names against fixed regular expressions, and strips accents
' and disallowed characters from text. Each validator trims its input, tries one pattern, and
' treats null or empty input as valid. Any exception is rethrown wrapped in a new one whose
' message starts with "Error al validar".
Imports System.Text
Imports System.Text.RegularExpressions

Namespace BusinessLayer
Public Class CLS_RegEx

    ' 1.- RFC
    Public Shared Function IsRFCValid(ByVal Value As String) As Boolean
        Try
            If String.IsNullOrEmpty(Value) = False Then
                ' Three or four uppercase letters, a YYMMDD date (month 01-12, day 01-31), two
                ' letters or digits, then A or a digit; parts may be split by a hyphen with
                ' optional spaces, so "ABC-850101-XY5" and "ABCD850101XY5" both match.
                Dim regex_pattern As String = "^([A-ZÑ&]{3,4}) ?(?:- ?)?(\d{2}(?:0[1-9]|1[0-2])(?:0[1-9]|[12]\d|3[01])) ?(?:- ?)?([A-Z\d]{2})([A\d])$"
                Dim match As Match = Regex.Match(Value.Trim, regex_pattern)
                If Not match.Success Then
                    Return False
                End If
                Return True
            Else
                ' Blank input passes, so required-field checks must happen elsewhere.
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al validar: {0}", ex.Message))
        End Try

    End Function

    Public Shared Function IsRFCValidPersonaFisica(ByVal Value As String) As Boolean
        Try
            If String.IsNullOrEmpty(Value) = False Then
                ' Lowercase is accepted, and with no end anchor anything after the eleventh
                ' character is ignored.
                Dim regex_pattern As String = "^(([A-Z]|[a-z]|\s){1})(([A-Z]|[a-z]){3})([0-9]{2})([0-9]{2})(([A-Z]|[a-z]|[0-9]){3})"
                Dim match As Match = Regex.Match(Value.Trim, regex_pattern)
                If Not match.Success Then
                    Return False
                End If
                Return True
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al validar: {0}", ex.Message))
        End Try

    End Function

    Public Shared Function IsRFCValidPersonaFisica_Guion(ByVal Value As String) As Boolean
        Try
            If String.IsNullOrEmpty(Value) = False Then
                ' Same parts as the unhyphenated variant, each separated by a single hyphen, e.g.
                ' "ABCD-85-01-XY5".
                Dim regex_pattern As String = "^(([A-Z]|[a-z]|\s){1})(([A-Z]|[a-z]){3})[-]([0-9]{2})[-]([0-9]{2})[-](([A-Z]|[a-z]|[0-9]){3})"
                Dim match As Match = Regex.Match(Value.Trim, regex_pattern)
                If Not match.Success Then
                    Return False
                End If
                Return True
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al validar: {0}", ex.Message))
        End Try

    End Function

    ' 2.- Nombre de archivos
    Public Shared Function FileNameIsValid(ByVal FileName As String) As Boolean
        Try
            If String.IsNullOrEmpty(FileName) = False Then
                ' No leading dot, none of \ / : * ? " < > |, an alphanumeric before the last dot,
                ' and a 1-5 character alphanumeric extension: "report.pdf" passes, ".env" and
                ' "file.html5x" fail.
                Dim regex_pattern As String = "^[^.][^\\/:*?""<>|]*[a-zA-Z0-9]+\.[a-zA-Z0-9]{1,5}$"
                Dim match As Match = Regex.Match(FileName.Trim, regex_pattern)
                If Not match.Success Then
                    Return False
                End If
                Return True
            Else
                Return True
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al validar: {0}", ex.Message)
            ' Only this validator prints the message before rethrowing.
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ' 4.- Caracteres raros
    Public Shared Function CleanDiacritics(ByVal Value As String, Optional ByVal Regex As String = "[^&^_@|a-zA-Z0-9 ,./-]") As String
        Try
            If String.IsNullOrEmpty(Value) = False Then
                ' FormD splits accented letters into base letter plus combining mark, which the
                ' default pattern removes, so "Peña" becomes "Pena".
                Dim Txt As String = Value.Normalize(NormalizationForm.FormD)
                ' Fully qualified because the parameter named Regex hides the class; a
                ' caller-supplied pattern replaces the default.
                Dim r As New System.Text.RegularExpressions.Regex(Regex)
                Return r.Replace(Txt, String.Empty)

            Else
                Return Value
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function IsRFCValid2(ByVal Value As String) As Boolean
        Try
            If String.IsNullOrEmpty(Value) = False Then
                ' No separators allowed, and the three characters of the homoclave follow the date,
                ' e.g. "ABCD850101XY5".
                Dim regex_pattern As String = "^([A-Z,Ñ,&]){3,4}([0-9]{2})(0[1-9]|1[0-2])(0[1-9]|1[0-9]|2[0-9]|3[0-1])((\w){3}|((\w){2}\d)|\d{3})$"
                Dim match As Match = Regex.Match(Value.Trim, regex_pattern)
                If Not match.Success Then
                    Return False
                End If
                Return True
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al validar: {0}", ex.Message))
        End Try
    End Function

End Class
End Namespace
