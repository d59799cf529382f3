Imports System
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace eBOOK.DataLayer


Public Class CLS_CRM_LISTCATALOG

    Public Const BookName As String = "CRM02_SISTEMA"

    Private Shared Function GetMasterBookName() As String
        Dim dt As DataTable
        Dim bExists As Boolean
        Dim strRet As String = String.Empty
        Try
            dt = SqlHelper.ExecuteDatatable("SELECT a.name AS table_name " _
                        & "FROM sys.tables as a " _
                        & "INNER JOIN sys.extended_properties as b " _
                        & "ON a.object_id=b.major_id " _
                        & "WHERE b.name='ES_CRM_MASTER' and b.value='1' " _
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

    Public Shared Function isCRMList(ByVal bookId As Integer) As Boolean
        Dim blnRet As Boolean
        Dim sqlCmd As String
        Dim MasterName As String
        Dim bExists As Boolean

        Try
            MasterName = GetMasterBookName()
            If Not MasterName Is Nothing Then
                bExists = MasterName.Trim <> String.Empty
            Else
                bExists = False
            End If
            If bExists Then
                sqlCmd = "SELECT COUNT (*) " & _
                         "FROM " & MasterName & " " & _
                         "WHERE List_Id = " & bookId & " AND List_Name != '' AND List_Status = 1"
                Dim iRet As Integer = SqlHelper.ExecuteScalar(sqlCmd, CONFIG.SystemConnectionString)
                bExists = iRet > 0
                If bExists Then
                    blnRet = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error chequeando si el libro fuente pertenece a un catálogo CRM. " & ex.Message, "Venture")
        End Try
        Return blnRet
    End Function

    Public Shared Function GetCRMMasterBookId(ByVal listId As Integer) As Integer
        Dim iRet As Int32
        Dim sqlCmd As String
        Try
            sqlCmd = "SELECT mb.Book_Id " & _
                     "FROM " & GetMasterBookName() & " lm " & _
                         "INNER JOIN TR_BOOK_CATALOG mb " & _
                         "ON lm.List_Id = mb.Book_Id " & _
                     "WHERE List_Reference_Id = " & listId & " AND List_Name != '' AND List_Status = 1"
            iRet = SqlHelper.ExecuteScalar(sqlCmd, CONFIG.SystemConnectionString)

        Catch ex As Exception
            Console.WriteLine("Error obteniendo el libro principal del catálogo CRM - " & ex.Message)
        End Try

        Return iRet
    End Function

End Class

End Namespace
