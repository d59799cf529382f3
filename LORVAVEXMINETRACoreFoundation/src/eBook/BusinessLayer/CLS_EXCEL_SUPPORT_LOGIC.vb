' Two shared helpers: a file existence check that passes its arguments, including the ByRef
' length, straight to CLS_EXCEL_SUPPORT_DATA, and a conversion from a 1-based column number to
' Excel column letters.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace eBook.BusinessLayer
Public Class CLS_EXCEL_SUPPORT_LOGIC
#Region " Exist File "
    Public Overloads Shared Function ValidaArchivoExista(ByVal fileName As String, ByRef length As Long) As Boolean
        Return CLS_EXCEL_SUPPORT_DATA.ValidaArchivoExista(fileName, length)
    End Function
#End Region
    ''' <summary>
    ''' Index 0 gives an empty string and 1 to 26 give one letter. Above that, (index-1)\26 picks
    ''' the first letter and (index-1) Mod 26 the second: 28 gives 27\26 = 1, "A", and 27 Mod 26 =
    ''' 1, "B", so "AB". Two letters reach 702, which is "ZZ".
    ''' </summary>
    Public Shared Function getExcelColumnName(ByVal index As Integer) As String
        Dim myColumn As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim myIndex1 As Integer
        Dim myIndex2 As Integer

        If index = 0 Then
            Return String.Empty
        ElseIf index <= myColumn.Length Then
            Return myColumn.Substring(index - 1, 1)
        Else
            myIndex1 = CInt(Int(CDbl((index - 1) / myColumn.Length)))
            myIndex2 = (index - 1) Mod myColumn.Length
            Return myColumn.Substring(myIndex1 - 1, 1) + myColumn.Substring(myIndex2, 1)
        End If

    End Function
End Class
End Namespace
