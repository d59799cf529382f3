Imports System.Linq
Imports System.Reflection.Emit
Imports System.Collections.ObjectModel


Namespace BusinessLayer
''' <summary>
''' Reads named values from arguments of the form "-NAME=value&amp;NAME2=value2".
''' </summary>
Public Class CLS_ExecutableArguments

    Public Class ArgumentNames
        Public Const USR As String = "USR"
        Public Const PASS As String = "PASS"
        Public Const URLDOC As String = "URLDOC"
    End Class

    ''' <summary>
    ''' Hashtable.Add throws on a duplicate key, so the three parameter constants must differ. Every
    ''' value starts as Nothing.
    ''' </summary>
    Public Function GetArgumentHashtable() As Hashtable

        Dim outputHashTable As New Hashtable

        outputHashTable.Add(Param.CommonParameters.PARAMETER_URL_EVRERA_FILE_IMPORT, Nothing)
        outputHashTable.Add(Param.CommonParameters.PARAMETER_DOC_NUMBER_CAP_ID, Nothing)

        outputHashTable.Add(Param.CommonParameters.PARAMETER_CAP_ID, Nothing)

        Return outputHashTable
    End Function

    ''' <summary>
    ''' Returns String.Empty when the name is not found or the list is empty. An empty or all-blank
    ''' argument is skipped.
    ''' </summary>
    Public Shared Function ArgumentRequest(ByVal CommandLine As ReadOnlyCollection(Of String), ByVal DesiredArgument As String) As String
        Dim ReturnValue As String = String.Empty

        If Not IsNothing(CommandLine) AndAlso CommandLine.Count > 0 Then
            For Each Argument In CommandLine
                If Argument.Trim().StartsWith("-") Then
                    Dim sLines As String() = Argument.Substring(1).Split("&")

                    If Not IsNothing(sLines) AndAlso sLines.Count > 0 Then

                        For Each sLine In sLines
                            ' A segment matches if the text before its first "=" equals the name, and the first
                            ' match wins. For "-USR=u1&PASS=p1" with "PASS", the value is "p1".
                            If InStr(sLine, "=") > 0 AndAlso sLine.Substring(0, InStr(sLine, "=") - 1).Trim() = DesiredArgument Then
                                Dim indexEquals As Integer = InStr(sLine, "=")

                                ' The value is everything after the first "=", so "K=a=b" gives
                                ' "a=b".
                                ReturnValue = sLine.Substring(indexEquals)
                                Return ReturnValue
                            End If
                        Next
                    End If

                End If
            Next

        End If

        Return ReturnValue
    End Function



End Class
End Namespace
