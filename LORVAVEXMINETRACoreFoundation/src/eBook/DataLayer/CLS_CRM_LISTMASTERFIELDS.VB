Imports System
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace eBOOK.DataLayer

Public Class CLS_CRM_LISTMASTERFIELDS


    Public Const BookName As String = "CRM06_SISTEMA"

    Property List_Name As String = String.Empty
    Property List_Id As Integer
    Property Field_Name As String = String.Empty

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _intValue1 As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _textValue1 As String = String.Empty
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _textValue2 As String = String.Empty
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _intValue2 As Integer

    Private Shared Function GetMasterBookName() As String
        Dim dt As DataTable
        Dim bExists As Boolean
        Dim strRet As String = String.Empty
        Try
            dt = SqlHelper.ExecuteDatatable("SELECT a.name AS table_name " _
                        & "FROM sys.tables as a " _
                        & "INNER JOIN sys.extended_properties as b " _
                        & "ON a.object_id=b.major_id " _
                        & "WHERE b.name='ES_CRM_MASTER_FL' and b.value='1' " _
                        & "ORDER BY a.name", CONFIG.SystemConnectionString)
            If Not dt Is Nothing Then
                bExists = dt.Rows.Count > 0
            Else
                bExists = False
            End If
            If bExists Then
                strRet = dt.Rows(0).Item(eBOOK.TABLES_COLUMNS.TABLE_NAME).ToString.Trim
            End If
        Catch ex As Exception
            Console.WriteLine("Error obteniendo Master Book Name - " & ex.Message)
        End Try
        Return strRet
    End Function

    Public Shared Function GetFieldsInfo(ByVal listid As Integer) As DataTable
        Dim dtInfo As DataTable = Nothing
        Dim MasterName As String
        Dim bExists As Boolean
        Dim sql As String

        Try
            MasterName = GetMasterBookName()
            If Not MasterName Is Nothing Then
                bExists = MasterName.Trim <> String.Empty
            Else
                bExists = False
            End If
            If bExists Then
                sql = "SELECT Field_Name FROM " & MasterName & " WHERE List_Id = " & listid & " AND List_Name != '' AND List_Status = 1"
                dtInfo = SqlHelper.ExecuteDatatable(sql, CONFIG.SystemConnectionString)
            End If

        Catch ex As Exception
            Console.WriteLine("Error obteniendo info del catalogo CRM - " & ex.Message)

        End Try

        Return dtInfo
    End Function

End Class

End Namespace
