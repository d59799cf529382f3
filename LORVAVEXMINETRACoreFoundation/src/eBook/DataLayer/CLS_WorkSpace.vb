Imports System.Text
Imports System.Text.RegularExpressions
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.[GLOBAL]
Namespace eBOOK.DataLayer

Public Class CLS_WorkSpace
    Inherits CLS_CONF_REPORTES
    ''' <summary>Reconstruye una tabla asignandole como parametro el nombre de la misma y el statement para dicha tabla</summary>
    Public Shared Sub ReBuildTable(ByVal SqlStatement As String, ByVal TableName As String)
        ' Calls BuildTable first, then drops TableName and records a Drop table row in gPurge with
        ' the current user's initials; any failure, including a Nothing gUsuario, is rethrown as a
        ' new Exception carrying the message.
        Try
            Dim SqlStatement_ As String = SqlStatement
            Dim TableName_ As String = TableName
            BuildTable(SqlStatement_, TableName_)
            SqlHelper.ExecuteNonQuery("DROP TABLE " & TableName & ";", CONFIG.SystemConnectionString, 90)
            SqlHelper.ExecuteNonQuery("INSERT INTO gPurge (date,tables,[user],action) VALUES (getdate(),'" & TableName & "','" & gUsuario.Iniciales & "','Drop table')", CONFIG.SystemConnectionString, 90)
        Catch ex As Exception
            Dim Message As String = "Se presentaron las siguientes excepciones: " & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub
    ''' <summary>Construye una tabla</summary>
    Public Shared Sub BuildTable(ByVal SqlStatement As String, ByVal TableName As String)
        ' Turns a SELECT into SELECT ... INTO TableName after dropping any table of that name. It
        ' then looks for a companion table whose name starts with TableName followed by W and is
        ' not a WDisplay table, and re-creates it; errors are rethrown as a new Exception with the
        ' message.
        Try
            Dim SqlDtReader As SqlClient.SqlDataReader = Nothing
            Try
                Dim SelectStatement As New StringBuilder
                SelectStatement.AppendLine("IF OBJECT_ID('" & TableName & "') IS NOT NULL DROP TABLE " & TableName & ";")
                ' Regex Index is 0-based and Mid is 1-based, hence the +1: for SELECT a FROM t the
                ' match is at 9, FromPos is 10, and the result is SELECT a  INTO X FROM t. Only
                ' the first whole-word FROM counts; when there is none, Index is 0 and INTO lands
                ' before SELECT, so the SQL fails.
                Dim FromPos As Integer = Regex.Match(SqlStatement.Trim, "\bFROM\b", RegexOptions.IgnoreCase).Index + 1
                SelectStatement.AppendLine(Mid(SqlStatement.Trim, 1, FromPos - 1) & " INTO " & TableName & " " & Mid(SqlStatement.Trim, FromPos) & ";")
                SqlHelper.ExecuteNonQuery(SelectStatement.ToString(), CONFIG.SystemConnectionString, 90)
                ' SUBSTRING starting at 0 returns LEN-4 characters, so the first column is the
                ' table name without its last four characters; a 10-character name yields its
                ' first 6.
                SelectStatement = New StringBuilder("declare @TableName varchar(50);select SUBSTRING(TABLE_NAME,0,LEN(TABLE_NAME)-3) AS TableName from INFORMATION_SCHEMA.tables where TABLE_NAME like '" & TableName & "W%' and TABLE_NAME not like '%WDisplay%'")
                SqlDtReader = SqlHelper.ExecuteReader(SelectStatement.ToString, CONFIG.SystemConnectionString)
                Dim HasRows = SqlDtReader.HasRows
                If HasRows Then
                    ' Only the first matching row is used: its value names the source table, and
                    ' the companion TableName + W + value is dropped, logged in gPurge and rebuilt
                    ' as a single llRow column of zeros, one for each source row whose Primary is
                    ' 0.
                    SqlDtReader.Read()
                    SqlHelper.ExecuteNonQuery("DROP TABLE " & TableName & "W" & SqlDtReader.GetValue(0).ToString.Trim & ";", CONFIG.SystemConnectionString)
                    SqlHelper.ExecuteNonQuery("INSERT INTO gPurge (date,tables,[user],action) VALUES (getdate(),'" & TableName & "W" & SqlDtReader.GetValue(0).ToString.Trim & "','" & gUsuario.Iniciales & "','Drop table')", CONFIG.SystemConnectionString)
                    SqlHelper.ExecuteNonQuery("SELECT 0 AS llRow INTO " & TableName & "W" & SqlDtReader.GetValue(0).ToString.Trim & " FROM " & SqlDtReader.GetValue(0).ToString.Trim & " WHERE [Primary]=0;", CONFIG.SystemConnectionString)
                End If
                SqlDtReader.Close()
            Finally
                ' Closing again in Finally covers the path where an exception skips the Close
                ' above; closing an already closed SqlDataReader has no effect.
                If SqlDtReader IsNot Nothing Then SqlDtReader.Close()

            End Try
        Catch ex As Exception
            Dim Message As String = "Se presentaron las siguientes excepciones: " & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub

    ''' <summary>Obtiene todas las listadas que no tienen reporte</summary>
    Public Shared Function GetSimpleHelpTable() As DataTable
        ' Lists Bookshelf books with their Dictionary name that have either no conf_reportes row
        ' or a conf_reportes row with idengine 3; errors are rethrown as a new Exception with the
        ' message.
        Dim Bookshelf As DataTable
        Try
            Bookshelf = SqlHelper.ExecuteDatatable("SELECT t1.Idbook,t2.BookName FROM Bookshelf T1 INNER JOIN dictionary T2 ON T1.idbook=T2.Idbook LEFT JOIN conf_reportes T3 ON T3.book_id=T1.idbook WHERE T3.book_id IS NULL OR t3.idengine=3", CONFIG.SystemConnectionString)
        Catch ex As Exception
            Dim Message As String = String.Format("Se presentaron las siguientes excepciones: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return Bookshelf
    End Function

    ''' <summary>Obtiene todos los workspace disponibles para crear listadas</summary>
    Public Shared Function GetWorkSpacesAvailable() As DataTable
        ' Applies the same conf_reportes rule to the main books of WorkSpaces_Features and
        ' excludes Dictionary rows with isenc 1; the id returned is WorkSpaces_Features.Idbook,
        ' while the name is that of the main book.
        Dim Bookshelf As DataTable
        Try
            Bookshelf = SqlHelper.ExecuteDatatable("SELECT t2.Idbook,t3.BookName FROM Bookshelf T1 INNER JOIN WorkSpaces_Features T2 ON T1.idbook=T2.Idbook_Main INNER JOIN Dictionary T3 ON T2.idbook_Main=T3.idbook LEFT JOIN conf_reportes T4 ON T4.book_id=T1.idbook WHERE (T4.book_id IS NULL OR t4.idengine=3) AND T3.isenc<>1", CONFIG.SystemConnectionString)
        Catch ex As Exception
            Dim Message As String = String.Format("Se presentaron las siguientes excepciones: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return Bookshelf
    End Function

End Class
End Namespace
