' Reads and writes the general CRM configuration record kept in the "CRM_GeneralConfig" eBOOK. The
' parameterless GetEntityObject resolves the book's header table, reads it and passes the first
' row to the DataRow overload, which maps the columns onto a CLS_GeneralConfigInfo. Insert and
' Update go the other way, packing the same columns into a CLS_FieldValues list for the eBOOK
' helpers. Every method catches any failure, writes a prefixed message to the console and rethrows
' a new Exception carrying that message.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace CRM.DataLayer
Public Class CLS_GeneralConfigDAL
    ''' <summary>
    ''' Used both to resolve the physical header table and as the target of InsertinBook and
    ''' UpdateinBook, so all four methods follow it.
    ''' </summary>
    Public Const BookName As String = "CRM_GeneralConfig"

    Public Shared Function GetEntityObject() As EntityObjects.CLS_GeneralConfigInfo
        Try
            Dim EntObj As EntityObjects.CLS_GeneralConfigInfo = Nothing
            ' An empty name throws below, and that throw is caught by this method's own Catch, so
            ' callers see "ERROR OBTANING GET DATA: The app can not found CRM_GeneralConfig
            ' eBOOK".
            Dim HeaderTableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim Query As String = $"SELECT * FROM {HeaderTableName}"
                Dim Tabla As DataTable = SQLDisconectedSchema.ExecuteDatatable(Query, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                ' Only the first row is used, even if several exist; an empty table yields a fresh
                ' default object rather than Nothing.
                If Tabla IsNot Nothing AndAlso Tabla.Rows.Count > 0 Then
                    EntObj = GetEntityObject(Tabla.Rows(0))
                Else
                    EntObj = New EntityObjects.CLS_GeneralConfigInfo
                End If
            Else
                Throw New Exception($"The app can not found {BookName} eBOOK")
            End If

            Return EntObj
        Catch ex As Exception
            Dim strErrMsg As String
            strErrMsg = $"ERROR OBTANING GET DATA: {ex.Message}"
            Console.WriteLine(strErrMsg)
            Throw New Exception(strErrMsg)
        End Try
    End Function

    Public Shared Function GetEntityObject(ByVal Row As DataRow) As EntityObjects.CLS_GeneralConfigInfo
        Try
            If Row IsNot Nothing Then
                Dim EntObj As New EntityObjects.CLS_GeneralConfigInfo
                With EntObj
                    ' Id is copied only when not null; ClientNextCode needs no such check because
                    ' DBNull.ToString gives an empty string.
                    If Not IsDBNull(Row(eBOOK.DataLayer.FieldId)) Then
                        .Id = Row(eBOOK.DataLayer.FieldId)
                    End If
                    .ClientNextCode = Row(CLS_CodeConfigDAL.FieldClientNextCode).ToString.Trim
                    ' AndAlso keeps the null test ahead of the comparison; only a stored 1 sets
                    ' the flag, and any other value leaves the default.
                    If Not IsDBNull(Row(CLS_CodeConfigDAL.FieldAllowFrontReplicate)) _
                    AndAlso Row(CLS_CodeConfigDAL.FieldAllowFrontReplicate) = 1 Then
                        .AllowFrontReplication = True
                    End If
                End With
                Return EntObj
            Else
                ' Raised inside the Try, so callers receive it as "ERROR GETTING BATCHCODE DATA:
                ' Row cannot be empty. ".
                Throw New Exception("Row cannot be empty. ")
            End If

        Catch ex As Exception
            Dim strErrMsg As String
            strErrMsg = $"ERROR GETTING BATCHCODE DATA: {ex.Message}"
            Console.WriteLine(strErrMsg)
            Throw New Exception(strErrMsg)
        End Try
    End Function

    Public Shared Function Insert(ByVal GeneralCfg As EntityObjects.CLS_GeneralConfigInfo) As Integer
        Try
            If GeneralCfg IsNot Nothing Then
                With GeneralCfg
                    Dim Fields As New List(Of CLS_FieldValues)
                    Fields.Add(New CLS_FieldValues(CLS_CodeConfigDAL.FieldClientNextCode, .ClientNextCode, FieldType.Texto))
                    ' The flag is stored as 1 or 0, which matches the reader's test for 1; no Id
                    ' is sent, and InsertinBook's Integer is returned as is.
                    Fields.Add(New CLS_FieldValues(CLS_CodeConfigDAL.FieldAllowFrontReplicate, IIf(.AllowFrontReplication, 1, 0), FieldType.Numero))
                    Return eBOOK.DataLayer.Functions.InsertinBook(BookName, Fields, Nothing)
                End With
            Else
                Throw New Exception("GeneralCfg parameter cannot empty.")
            End If

        Catch ex As Exception
            Dim strErrMsg As String
            strErrMsg = $"ERROR INSERTANDO INFORMACION: {ex.Message}"
            Console.WriteLine(strErrMsg)
            Throw New Exception(strErrMsg)
        End Try
    End Function

    Public Shared Function Update(ByVal GeneralCfg As EntityObjects.CLS_GeneralConfigInfo) As Integer
        Try
            If GeneralCfg IsNot Nothing Then
                With GeneralCfg
                    Dim Fields As New List(Of CLS_FieldValues)
                    ' Id goes both into the field list and as the record key for UpdateinBook; it
                    ' is not checked for zero here.
                    Fields.Add(New CLS_FieldValues(eBOOK.DataLayer.FieldId, .Id, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues(CLS_CodeConfigDAL.FieldClientNextCode, .ClientNextCode, FieldType.Texto))
                    Fields.Add(New CLS_FieldValues(CLS_CodeConfigDAL.FieldAllowFrontReplicate, IIf(.AllowFrontReplication, 1, 0), FieldType.Numero))
                    Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, Fields, Nothing, .Id)
                End With
            Else
                Throw New Exception("GeneralCfg parameter cannot empty.")
            End If

        Catch ex As Exception
            Dim strErrMsg As String
            strErrMsg = $"ERROR UPDATEANDO INFORMACION: {ex.Message}"
            Console.WriteLine(strErrMsg)
            Throw New Exception(strErrMsg)
        End Try
    End Function

End Class
End Namespace
