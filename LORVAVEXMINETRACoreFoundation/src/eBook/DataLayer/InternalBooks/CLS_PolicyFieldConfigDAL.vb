' Reads, inserts, updates and clears field-configuration records that are stored as rows in a book
' table, mapping each row to a CLS_PolicyFieldConfigInfo. The constructor takes the connection
' string from the global configuration, and the read and clear methods use it for their SQL.
' Insert and Update instead build a list of column/value/type triples and hand it to the shared
' Functions book helpers. GetFieldsConfiguration runs each returned row through FillInfo, whose
' failures are rewrapped at both levels.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
Public Class CLS_PolicyFieldConfigDAL
    Public Const BookName As String = "dbCONF_CAPTURAScampos"

    ''' <summary>
    ''' Stays Nothing when the global configuration or its SystemConnectionString is missing or
    ''' empty, so set it before querying in that case.
    ''' </summary>
    Property ConnectionString As String
    Public Sub New()
        If Not PROCNASA.GLOBAL.CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub
    ''' <summary>
    ''' Returns a new object for a non-null row; a null row throws inside the Try, so the caller
    ''' receives the wrapped message rather than the original exception.
    ''' </summary>
    Private Function FillInfo(ByVal dr As DataRow) As CLS_PolicyFieldConfigInfo
        Try
            If dr IsNot Nothing Then
                Dim obj As New CLS_PolicyFieldConfigInfo
                '
                With obj
                    ' ConfigurationId and Id are copied only when not DBNull, so a null column
                    ' leaves the object's own value in place.
                    If Not IsDBNull(dr(p.a(112476554))) Then .ConfigurationId = dr(p.a(112476554))
                    ' Calling ToString on a DBNull value yields an empty string, so a null text
                    ' column maps to "" instead of failing.
                    .FieldName = dr(p.a(112567591)).ToString.Trim
                    .FieldType = dr(p.a(112567605)).ToString.Trim
                    .SectionType = dr(p.a(112476664)).ToString.Trim

                    ' Each flag becomes True only when the trimmed column equals the same
                    ' p.a(112701234) value; any other content, including null, leaves the flag
                    ' unset.
                    If dr(p.a(112573125)).ToString.Trim = p.a(112701234) Then .IsCharge = True
                    If dr(p.a(112573143)).ToString.Trim = p.a(112701234) Then .IsCredit = True
                    If dr(p.a(112573145)).ToString.Trim = p.a(112701234) Then .IsGroup = True
                    If dr(p.a(112573163)).ToString.Trim = p.a(112701234) Then .IsIdCaptura = True

                    If Not IsDBNull(dr(p.a(112678592))) Then .Id = dr(p.a(112678592))
                End With
                Return obj
            Else
                Throw New Exception(p.a(112573177))
            End If
        Catch ex As Exception
            ' The rethrown exception carries only the formatted message text, not the inner
            ' exception or its stack trace.
            Dim msg As String = String.Format(p.a(112573112), ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing when the id is not positive, but an empty list when a positive id matches no
    ''' rows, so callers must check for both.
    ''' </summary>
    Public Function GetFieldsConfiguration(ByVal ConfigurationId As String) As List(Of CLS_PolicyFieldConfigInfo)
        Dim rtn As List(Of CLS_PolicyFieldConfigInfo) = Nothing
        Try
            ' The string id is converted to a number for this comparison; for example "0" skips
            ' the query and returns Nothing, and a non-numeric value raises an exception that the
            ' Catch rewraps.
            If ConfigurationId > 0 Then
                Dim dtBookName As String = Functions.GetHeaderTableName(p.a(112573024))
                '
                Dim sql As String = String.Format(p.a(112572932), dtBookName, p.a(112476554), ConfigurationId)
                Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql, ConnectionString)
                Dim rtnTemp As New List(Of CLS_PolicyFieldConfigInfo)
                '
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each dr As DataRow In dt.Rows
                        rtnTemp.Add(FillInfo(dr))
                    Next
                End If
                rtn = rtnTemp
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(p.a(112572988), ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Has no Try block, so failures from the book helper reach the caller unwrapped; the return
    ''' value is whatever InsertinBook produces.
    ''' </summary>
    Public Function Insert(PolicyFieldConfigInfo As CLS_PolicyFieldConfigInfo) As Integer
        Dim rtnId As Integer
        '
        Dim listParameters As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
        With PolicyFieldConfigInfo
            ' Only the configuration id is sent as a number; the remaining values, flags included,
            ' go as text.
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112476554), .ConfigurationId, ModEnums.FieldType.Numero))
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112567591), .FieldName, ModEnums.FieldType.Texto))
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112567605), .FieldType, ModEnums.FieldType.Texto))

            ' Booleans are stored as the text "1" or "0", which FillInfo reads back through its
            ' string comparison.
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112573125), CStr(IIf(PolicyFieldConfigInfo.IsCharge, 1, 0)), ModEnums.FieldType.Texto))
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112573143), CStr(IIf(PolicyFieldConfigInfo.IsCredit, 1, 0)), ModEnums.FieldType.Texto))
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112573145), CStr(IIf(PolicyFieldConfigInfo.IsGroup, 1, 0)), ModEnums.FieldType.Texto))
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112573163), CStr(IIf(PolicyFieldConfigInfo.IsIdCaptura, 1, 0)), ModEnums.FieldType.Texto))
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112476664), .SectionType, ModEnums.FieldType.Texto))
        End With
        '
        rtnId = Functions.InsertinBook(p.a(112573024), listParameters, Nothing)
        Return rtnId
    End Function
    Public Function Update(PolicyFieldConfigInfo As CLS_PolicyFieldConfigInfo) As Long
        Dim rtnCont As Long
        '
        Dim listParameters As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
        With PolicyFieldConfigInfo
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112476554), .ConfigurationId, ModEnums.FieldType.Numero))
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112567591), .FieldName, ModEnums.FieldType.Texto))
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112567605), .FieldType, ModEnums.FieldType.Texto))

            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112573125), CStr(IIf(PolicyFieldConfigInfo.IsCharge, 1, 0)), ModEnums.FieldType.Texto))
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112573143), CStr(IIf(PolicyFieldConfigInfo.IsCredit, 1, 0)), ModEnums.FieldType.Texto))
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112573145), CStr(IIf(PolicyFieldConfigInfo.IsGroup, 1, 0)), ModEnums.FieldType.Texto))
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112573163), CStr(IIf(PolicyFieldConfigInfo.IsIdCaptura, 1, 0)), ModEnums.FieldType.Texto))
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112476664), .SectionType, ModEnums.FieldType.Texto))

            ' Id is also included as a column value here, unlike Insert, which sends no Id.
            listParameters.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(112678592), CStr(PolicyFieldConfigInfo.Id), ModEnums.FieldType.Numero))
        End With
        '
        rtnCont = Functions.UpdateinBook(p.a(112573024), listParameters, Nothing, CLng(System.Math.Abs(PolicyFieldConfigInfo.Id)))
        Return rtnCont
    End Function
    ''' <summary>
    ''' Returns True after the statement runs; any error is rethrown, so the method never returns
    ''' False.
    ''' </summary>
    Public Function ClearFields(ByVal ConfigurationId As Integer) As Boolean
        Try
            Dim dtBookName As String = Functions.GetHeaderTableName(p.a(112573024))
            '
            Dim sql As String = String.Format(p.a(112573420), dtBookName, p.a(112476554), ConfigurationId)
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)
            Return True
        Catch ex As Exception
            Dim msg As String = String.Format(p.a(112573375), ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
End Class
End Namespace
